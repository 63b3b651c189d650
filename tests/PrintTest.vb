Public Class PrintTest
    <Fact>
    Public Sub F7WritesReportPagesToPdf()
        Dim strDir As String = fncTempDir("ya0231pdf")
        subSettings(Sub(x) x.XmlPDF_PATH = strDir)
        subRun(Sub(f)
                   f.txt日付From.Text = "2026/12/16"
                   subAnswer("発注残管理表(ｱｲﾃﾑ)ＰＤＦ書出し", "Save")
                   f.CntFP.mbtnKey(7).PerformClick()
               End Sub)
        Dim strPdf As String = Text.Encoding.ASCII.GetString(IO.File.ReadAllBytes(IO.Path.Combine(strDir, "発注残管理表(ｱｲﾃﾑ)_YA0231.PDF")))
        Assert.StartsWith("%PDF-", strPdf)
        Assert.Equal(3, Text.RegularExpressions.Regex.Matches(strPdf, "/Type/Page/").Count)
    End Sub

    <Fact>
    Public Sub F6PrintsPagesToSettingsPrinter()
        Dim strDir As String = IO.Path.Combine(gstrDir, "printers", "TESTPRN")
        If IO.Directory.Exists(strDir) Then IO.Directory.Delete(strDir, True)
        subSettings(Sub(x) x.Xmlプリンター = "TESTPRN")
        Dim strMsg As String = ""
        subRun(Sub(f)
                   f.txt日付From.Text = "2026/12/16"
                   f.CntFP.mbtnKey(6).PerformClick()
                   strMsg = f.CntFP.Controls("lblMsg").Text
               End Sub)
        Assert.Equal(3, IO.Directory.GetFiles(strDir, "*.png").Length)
        Assert.Equal("印刷が終了しました。", strMsg)
    End Sub
End Class
