Public Class StartTest
    <Fact>
    Public Sub StartShowsRangeScreenAndF1SavesOperator()
        subSettings()
        IO.File.Delete(gstr画面定義)
        subRun(Sub(f)
                   Assert.Equal("YA0231発注残管理表(ｱｲﾃﾑ)", f.Text)
                   Assert.Equal("テスト商事", f.CntHP.mcntHP_NAME(1))
                   Assert.Equal("00042", f.CntHP.mcntHP_NAME(8))
                   For Each k In {1, 3, 5, 6, 7, 8, 13, 17}
                       Assert.True(f.Fkey(k), "key " & k)
                   Next
                   Assert.Equal({"終了", "表示", "即印字", "ＰＤＦ", "ＣＳＶ", "担当者", "設定"},
                                {f.CntFP.mcntFPstrB_NAME(1), f.CntFP.mcntFPstrB_NAME(5), f.CntFP.mcntFPstrB_NAME(6), f.CntFP.mcntFPstrB_NAME(7),
                                 f.CntFP.mcntFPstrB_NAME(8), f.CntFP.mcntFPstrB_NAME(13), f.CntFP.mcntFPstrB_NAME(17)})
                   Assert.True(f.txt店舗From.Visible And f.txt店舗To.Visible And f.txt部門From.Visible And f.txt仕入先From.Visible)
                   Assert.Equal(Format(Now, "yyyy/MM/dd"), f.txt日付From.Text)
                   Assert.False(f.txtメーカーFrom.Visible)
                   Assert.True(f.rbn1_1.Checked And f.rbn1_2.Visible And f.chk1_1.Checked And f.chk1_2.Checked)
                   Assert.True(IO.File.Exists(gstr画面定義))
               End Sub)
        Assert.Equal("00042", fncSettings().Xml担当者)
    End Sub
End Class
