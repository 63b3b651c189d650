''' <summary>
''' Runs the program from its Sub Main on an STA thread over fresh shared objects and settings, and
''' hands the test the range screen once it is shown.
''' </summary>
Friend Module TestHost
    Friend ReadOnly gstrDir As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c)
    Friend ReadOnly gstrSetting As String = gstrDir & "/INI/Setting.xml"
    Friend ReadOnly gstr画面定義 As String = gstrDir & "/INI/YA0231_発注残管理表.xml"

    ''' <summary>Writes the settings file (sample database, store 99999, operator 42) and drops the screen definition.</summary>
    Friend Sub subSettings(Optional ByVal actEdit As Action(Of Xml初期設定Data) = Nothing)
        Dim c As New clsCommDB With {.mstrPATH = gstrDir}
        With c.Xml初期設定
            .Xml名称 = "テスト商事" : .Xml担当者 = "42"
            .Xmlオラクル = "Host=127.0.0.1;Port=" & If(Environment.GetEnvironmentVariable("PGPORT"), "55432") & ";Username=postgres;Database=ya0231"
            .XmlCSV_WRITE_PATH = IO.Path.GetTempPath() : .XmlPDF_PATH = IO.Path.GetTempPath()
        End With
        actEdit?.Invoke(c.Xml初期設定)
        c.psb共通終了()
        IO.File.Delete(gstr画面定義)
    End Sub

    Friend Function fncSettings() As Xml初期設定Data
        Dim c As New clsCommDB With {.mstrPATH = gstrDir}
        Assert.True(c.pfc共通開始(Nothing))
        Return c.Xml初期設定
    End Function

    ''' <summary>
    ''' Starts the program; actStart runs on the UI thread before it, actShown once the range screen
    ''' shows. F1 then ends it.
    ''' </summary>
    Private mexErr As Exception

    Friend Sub subRun(ByVal actShown As Action(Of Frmプリント範囲), Optional ByVal actStart As Action(Of Frmプリント範囲) = Nothing)
        mexErr = Nothing
        Dim th As New Threading.Thread(Sub()
                                           Try
                                               AddHandler Application.ThreadException, Sub(o, e)
                                                                                           mexErr = If(mexErr, e.Exception)
                                                                                           Application.ExitThread()
                                                                                       End Sub
                                               subObjects()
                                               subShown(actShown)
                                               actStart?.Invoke(gFrmプリント範囲)
                                               Dim frms() As Form = {gFrmプリント範囲, gFrm集計明細, gFrmMs_Get, gFrmプリント範囲.gFrm店舗選択, gFrmプリント範囲.gFrm部門選択,
                                                                     gFrmプリント範囲.gFrm仕入選択, gFrmプリント範囲.gFrmメーカー選択, gFrmプリント範囲.gFrm季節選択}
                                               modYA0231.Main()
                                               ' disposed here, not by the finalizer, which would meet their fonts already freed
                                               For Each frm In frms.Concat(Application.OpenForms.Cast(Of Form).ToArray()) : frm.Dispose() : Next
                                           Catch ex As Exception
                                               mexErr = If(mexErr, ex)
                                           End Try
                                       End Sub)
        th.SetApartmentState(Threading.ApartmentState.STA)
        th.Start()
        Assert.True(th.Join(120000), "the program did not end")
        If mexErr IsNot Nothing Then Throw New Exception("in the program: " & mexErr.ToString, mexErr)
    End Sub

    ''' <summary>Fresh shared objects, made on the thread that runs the program.</summary>
    Private Sub subObjects()
        gobjCommDB = New clsCommDB : gobjTenpo = New clsTenpo : gobjBunri = New clsBunri : gobjBumon = New clsBumon
        gobjTanto = New clsTanto : gobjSystm = New clsSystm : gobjSiire = New clsSiire : gobjMaker = New clsMaker
        gobjSyohn = New clsSyohn : gobjSyohn_h = New clsSyohn_h : gobjSNAME = New clsSNAME
        gFrmMs_Get = New FrmMs_Get : gFrm集計明細 = New Frm集計明細 : gFrmプリント範囲 = New Frmプリント範囲
        gdtbMain = New DataTable : mcnnMate = New Npgsql.NpgsqlConnection
    End Sub

    Private Sub subShown(ByVal actShown As Action(Of Frmプリント範囲))
        Dim frm As Frmプリント範囲 = gFrmプリント範囲
        AddHandler frm.Shown, Sub() frm.BeginInvoke(Sub()
                                                        Try
                                                            actShown(frm)
                                                        Catch ex As Exception
                                                            mexErr = ex
                                                        End Try
                                                        If Not frm.IsDisposed AndAlso frm.Visible Then frm.CntFP.mbtnKey(1).PerformClick()
                                                    End Sub)
    End Sub

    ''' <summary>Runs fnc on the UI thread every 100 ms until it returns True.</summary>
    Friend Sub subWhen(ByVal fnc As Func(Of Boolean))
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub() If fnc() Then tmr.Stop()
        tmr.Start()
    End Sub

    ''' <summary>Once a form titled strTitle is open, hands it to act.</summary>
    Friend Sub subWhenShown(ByVal strTitle As String, ByVal act As Action(Of Form))
        subWhen(Function()
                    Dim frm As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible AndAlso f.Text = strTitle)
                    If frm IsNot Nothing Then act(frm)
                    Return frm IsNot Nothing
                End Function)
    End Sub

    ''' <summary>Once a dialog titled strTitle is open, presses its button captioned strButton.</summary>
    Friend Sub subAnswer(ByVal strTitle As String, ByVal strButton As String)
        subWhenShown(strTitle, Sub(frm) fncButton(frm, strButton).PerformClick())
    End Sub

    ''' <summary>An empty folder under the temporary folder.</summary>
    Friend Function fncTempDir(ByVal strName As String) As String
        Dim strDir As String = IO.Path.Combine(IO.Path.GetTempPath(), strName)
        If IO.Directory.Exists(strDir) Then IO.Directory.Delete(strDir, True)
        IO.Directory.CreateDirectory(strDir)
        Return strDir
    End Function

    Friend Function fncCsvLines(ByVal strDir As String) As String()
        Return IO.File.ReadAllLines(IO.Path.Combine(strDir, "発注残管理表(ｱｲﾃﾑ)_YA0231.csv"), Text.Encoding.GetEncoding("Shift_JIS"))
    End Function

    Private Function fncButton(ByVal ctl As Control, ByVal strText As String) As Button
        For Each c As Control In ctl.Controls
            If TypeOf c Is Button AndAlso c.Text.Replace("&", "") = strText Then Return CType(c, Button)
            Dim btn As Button = fncButton(c, strText)
            If btn IsNot Nothing Then Return btn
        Next
        Return Nothing
    End Function

    ''' <summary>Runs SQL on the sample database.</summary>
    Friend Sub subSQL(ByVal strSQL As String)
        Using cnn As New Npgsql.NpgsqlConnection(fncSettings().Xmlオラクル), cmd As New Npgsql.NpgsqlCommand(strSQL, cnn)
            cnn.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Lets the program write the default screen definition, then replaces text pairs in it.</summary>
    Friend Sub sub画面定義(ByVal ParamArray strPairs() As String)
        subRun(Sub(f) f.Refresh())
        Dim enc As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")
        Dim str As String = IO.File.ReadAllText(gstr画面定義, enc)
        For i As Integer = 0 To strPairs.Length - 1 Step 2
            Assert.Contains(strPairs(i), str)
            str = str.Replace(strPairs(i), strPairs(i + 1))
        Next
        IO.File.WriteAllText(gstr画面定義, str, enc)
    End Sub
End Module
