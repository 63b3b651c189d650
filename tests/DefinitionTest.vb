Public Class DefinitionTest
    <Fact>
    Public Sub SettingsDialogSavesPrinterUsedAtNextStart()
        subSettings()
        Dim frmSettings As Form = Nothing
        subRun(Sub(f)
                   subWhenShown("YA0231 設定", Sub(frm)
                                                 frmSettings = frm
                                                 frm.Controls("txtPrinter").Text = "PRN2"
                                                 CType(frm.Controls("btnSave"), Button).PerformClick()
                                             End Sub)
                   f.CntFP.mbtnKey(17).PerformClick()
               End Sub)
        Assert.True(frmSettings.IsDisposed, "the closed dialog is disposed")
        Assert.Contains("<Xmlプリンター>PRN2</Xmlプリンター>", IO.File.ReadAllText(gstr画面定義, Text.Encoding.GetEncoding("Shift_JIS")))
        Dim strDir As String = IO.Path.Combine(gstrDir, "printers", "PRN2")
        If IO.Directory.Exists(strDir) Then IO.Directory.Delete(strDir, True)
        Dim strSlot As String = ""
        subRun(Sub(f)
                   strSlot = f.CntHP.mcntHP_NAME(11)
                   f.txt日付From.Text = "2026/12/16"
                   f.CntFP.mbtnKey(6).PerformClick()
               End Sub)
        Assert.Equal("PRN2", strSlot)
        Assert.Equal(3, IO.Directory.GetFiles(strDir, "*.png").Length)
    End Sub

    <Fact>
    Public Sub HandEditedHeadingShowsInCsv()
        Dim strDir As String = fncTempDir("ya0231def")
        subSettings(Sub(x) x.XmlCSV_WRITE_PATH = strDir)
        sub画面定義("Dummy,アイテム,,期間発注計", "Dummy,品目,,期間発注計")
        subRun(Sub(f)
                   f.txt日付From.Text = "2026/12/16"
                   subAnswer("発注残管理表(ｱｲﾃﾑ)ＣＳＶ書出し", "Save")
                   f.CntFP.mbtnKey(8).PerformClick()
               End Sub)
        Dim strLines() As String = fncCsvLines(strDir)
        Assert.StartsWith("店舗,店舗名称,仕入先,仕入先名称,品目,品目名称,9月_発注足数,", strLines(1))
    End Sub

    <Fact>
    Public Sub BrokenDefinitionShowsMessage90AndEnds()
        subSettings()
        IO.File.WriteAllText(gstr画面定義, "<broken")
        Dim blnMsg, blnShown As Boolean
        subRun(Sub(f) blnShown = True,
               Sub(f)
                   subWhenShown("YA0231", Sub(frm)
                                               blnMsg = True
                                               frm.Close()
                                           End Sub)
               End Sub)
        Assert.True(blnMsg)
        Assert.False(blnShown)
    End Sub

    <Fact>
    Public Sub CommandLineFirstValueSetsProcessingType()
        subSettings()
        Dim lstType As New List(Of Integer)
        subRun(Sub(f)
                   Dim frmHost As mFrmYA0231 = Application.OpenForms.OfType(Of mFrmYA0231).First()
                   Dim flg = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                   For Each strCommand In {"3,X", "", "12abc"}
                       frmHost.GetType.GetMethod("subＣｏｍｍａｎｄ項目定義変換処理", flg).Invoke(frmHost, {Split(strCommand, ",")})
                       frmHost.GetType.GetMethod("subCommand_処理", flg).Invoke(frmHost, Nothing)
                       lstType.Add(gint処理タイプ)
                   Next
               End Sub)
        Assert.Equal({3, 0, 12}, lstType)
        Assert.Equal("X", gudtCommandData(2).mstrConnand)
    End Sub
End Class
