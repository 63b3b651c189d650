''' <summary>
''' Prints a report from the shared table gdtbMain as an unbound ActiveReports report, with one
''' detail record per table row. DataInitialize runs first. It fills the criteria and heading labels
''' through sub検索条件設定処理, registers every field name, and sets the page-header fields once. FetchData
''' then reads row mintI, writes the per-row fields as formatted text, and advances mintI until it
''' reaches mintDitailMax, which signals end of data. Detail_Format and GrpHSUB_Format share
''' mint背景色Cnt to shade detail rows alternately, and each GrpHSUB header restarts the pattern.
''' </summary>
Public Class RptYA0231_Out
    Inherits DataDynamics.ActiveReports.ActiveReport

    ''' <summary>
    ''' Index of the next gdtbMain row that FetchData reads. It only grows, so one report instance
    ''' walks the rows once.
    ''' </summary>
    Dim mintI As Integer = 0
    ''' <summary>
    ''' Shading counter. DataInitialize resets it to 0, each GrpHSUB header sets it to 1, and each
    ''' formatted detail row adds 1.
    ''' </summary>
    Dim mint背景色Cnt As Integer = 1
    ''' <summary>
    ''' The row count is captured when the report object is built, so rows added to gdtbMain later
    ''' are not fetched. With an empty table, the first FetchData call ends the data.
    ''' </summary>
    Private mintDitailMax As Integer = gdtbMain.Rows.Count
    Private Row As DataRow

    Private Sub RptYA0231_Out_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DataInitialize

        ' When gintIniTotalPage is 1, the total-page box sums over the whole report, the page box
        ' and Label5 are hidden, and Label6 moves to 9.66.
        If gintIniTotalPage = 1 Then
            Label6.Left = 9.66
            txtTotalPage.SummaryRunning = DataDynamics.ActiveReports.SummaryRunning.All
            txtPage.Visible = False
            Label5.Visible = False
        End If

        ' Fills the criteria and heading labels before any record is read.
        Call sub検索条件設定処理()                          '検索条件設定処理

        ' Unbound fields must be registered before the first FetchData, because both FetchData and
        ' the bound controls look them up by these exact names.
        Fields.Add("PGMID")
        Fields.Add("VER")
        Fields.Add("SEQ")
        Fields.Add("DATE")
        Fields.Add("TITLE")
        Fields.Add("TENPO_KEY")
        Fields.Add("SUB_KEY")
        Fields.Add("SUB_KEY_NM")

        Fields.Add("TENPO_CD")
        Fields.Add("TENPO_NM")
        Fields.Add("SUB_CD")
        Fields.Add("SUB_NM")
        Fields.Add("BUMON_CD")
        Fields.Add("BUMON_NM")
        Fields.Add("HKOSU_1")
        Fields.Add("HDKEI_1")
        Fields.Add("SKOSU_1")
        Fields.Add("SDKEI_1")
        Fields.Add("HKOSU_2")
        Fields.Add("HDKEI_2")
        Fields.Add("SKOSU_2")
        Fields.Add("SDKEI_2")
        Fields.Add("HKOSU_3")
        Fields.Add("HDKEI_3")
        Fields.Add("SKOSU_3")
        Fields.Add("SDKEI_3")
        Fields.Add("HKOSU_4")
        Fields.Add("HDKEI_4")
        Fields.Add("SKOSU_4")
        Fields.Add("SDKEI_4")
        Fields.Add("HKOSU_5")
        Fields.Add("HDKEI_5")
        Fields.Add("SKOSU_5")
        Fields.Add("SDKEI_5")
        Fields.Add("HKOSU_6")
        Fields.Add("HDKEI_6")
        Fields.Add("SKOSU_6")
        Fields.Add("SDKEI_6")
        Fields.Add("HKOSU_7")
        Fields.Add("HDKEI_7")
        Fields.Add("SKOSU_7")
        Fields.Add("SDKEI_7")
        ' KOSU_8 and DKEI_8 have no source column; FetchData computes them from the seventh group.
        Fields.Add("KOSU_8")
        Fields.Add("DKEI_8")

        ' Starting at 0 means a detail formatted before any GrpHSUB header is shaded WhiteSmoke.
        mint背景色Cnt = 0

        ' FetchData never writes these header fields, so every record keeps the values set here.
        Fields("TITLE").Value = gHeaderTitle
        Fields("PGMID").Value = gstrPGMID
        Fields("VER").Value = gstrVER
        ' The print sequence is shown as a plain integer without separators, e.g. 1234 gives
        ' "1234".
        Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")
        Fields("DATE").Value = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")

        ' The subtotal caption takes name 3 of header entry 2 when gintRbn1_Type is 1, otherwise
        ' name 4, with " 計" appended. FetchData uses the same switch to pick the SUB name lookup.
        If gintRbn1_Type = 1 Then
            Fields("SUB_KEY_NM").Value = gudt帳票ヘッダー項目Data(2).mstrHeaderNm3 & " 計"
        Else
            Fields("SUB_KEY_NM").Value = gudt帳票ヘッダー項目Data(2).mstrHeaderNm4 & " 計"
        End If

    End Sub

    Private Sub RptYA0231_Out_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles MyBase.FetchData

        ' mintI runs from 0 to mintDitailMax-1. With 3 rows, the fourth call finds mintI 3 > 2,
        ' sets EOF and stops.
        If mintI > mintDitailMax - 1 Then
            eArgs.EOF = True
            Exit Sub
        End If

        Row = gdtbMain.Rows(mintI)

        ' The key fields hold the raw integers, separate from the display fields. CInt throws on a
        ' DBNull or non-numeric value.
        Fields("TENPO_KEY").Value = CInt(Row.Item("TENPO"))

        Fields("TENPO_CD").Value = Format(CInt(Row.Item("TENPO")), "#0")
        ' Store code 99999 hides the code label and shows a fixed caption instead of calling
        ' fncTenpo_Nm_Get. The Visible flag is set per record, before that record's detail is
        ' formatted.
        If CInt(Row.Item("TENPO")) = 99999 Then
            lblTENPOCD.Visible = False
            Fields("TENPO_NM").Value = "店舗合計"
        Else
            lblTENPOCD.Visible = True
            Fields("TENPO_NM").Value = fncTenpo_Nm_Get(CInt(Row.Item("TENPO")))
        End If
        Fields("SUB_KEY").Value = CInt(Row.Item("SUB"))
        Fields("SUB_CD").Value = CInt(Row.Item("SUB"))
        ' gintRbn1_Type 1 looks SUB up with fncSiire_Nm_Get; any other value uses fncMaker_Nm_Get.
        If gintRbn1_Type = 1 Then
            Fields("SUB_NM").Value = fncSiire_Nm_Get(CInt(Row.Item("SUB")))
        Else
            Fields("SUB_NM").Value = fncMaker_Nm_Get(CInt(Row.Item("SUB")))
        End If
        Fields("BUMON_CD").Value = Format(CInt(Row.Item("BUMON")), "#0")
        Fields("BUMON_NM").Value = fncBumon_Nm_Get(CInt(Row.Item("BUMON")))

        ' Each amount is converted to Decimal and printed with thousands separators and no
        ' decimals, e.g. 12345.6 gives "12,346". A DBNull makes CDec throw.
        Fields("HKOSU_1").Value = Format(CDec(Row.Item("HKOSU_1")), "#,##0")
        Fields("HDKEI_1").Value = Format(CDec(Row.Item("HDKEI_1")), "#,##0")
        Fields("SKOSU_1").Value = Format(CDec(Row.Item("SKOSU_1")), "#,##0")
        Fields("SDKEI_1").Value = Format(CDec(Row.Item("SDKEI_1")), "#,##0")
        Fields("HKOSU_2").Value = Format(CDec(Row.Item("HKOSU_2")), "#,##0")
        Fields("HDKEI_2").Value = Format(CDec(Row.Item("HDKEI_2")), "#,##0")
        Fields("SKOSU_2").Value = Format(CDec(Row.Item("SKOSU_2")), "#,##0")
        Fields("SDKEI_2").Value = Format(CDec(Row.Item("SDKEI_2")), "#,##0")
        Fields("HKOSU_3").Value = Format(CDec(Row.Item("HKOSU_3")), "#,##0")
        Fields("HDKEI_3").Value = Format(CDec(Row.Item("HDKEI_3")), "#,##0")
        Fields("SKOSU_3").Value = Format(CDec(Row.Item("SKOSU_3")), "#,##0")
        Fields("SDKEI_3").Value = Format(CDec(Row.Item("SDKEI_3")), "#,##0")
        Fields("HKOSU_4").Value = Format(CDec(Row.Item("HKOSU_4")), "#,##0")
        Fields("HDKEI_4").Value = Format(CDec(Row.Item("HDKEI_4")), "#,##0")
        Fields("SKOSU_4").Value = Format(CDec(Row.Item("SKOSU_4")), "#,##0")
        Fields("SDKEI_4").Value = Format(CDec(Row.Item("SDKEI_4")), "#,##0")
        Fields("HKOSU_5").Value = Format(CDec(Row.Item("HKOSU_5")), "#,##0")
        Fields("HDKEI_5").Value = Format(CDec(Row.Item("HDKEI_5")), "#,##0")
        Fields("SKOSU_5").Value = Format(CDec(Row.Item("SKOSU_5")), "#,##0")
        Fields("SDKEI_5").Value = Format(CDec(Row.Item("SDKEI_5")), "#,##0")
        Fields("HKOSU_6").Value = Format(CDec(Row.Item("HKOSU_6")), "#,##0")
        Fields("HDKEI_6").Value = Format(CDec(Row.Item("HDKEI_6")), "#,##0")
        Fields("SKOSU_6").Value = Format(CDec(Row.Item("SKOSU_6")), "#,##0")
        Fields("SDKEI_6").Value = Format(CDec(Row.Item("SDKEI_6")), "#,##0")
        Fields("HKOSU_7").Value = Format(CDec(Row.Item("HKOSU_7")), "#,##0")
        Fields("HDKEI_7").Value = Format(CDec(Row.Item("HDKEI_7")), "#,##0")
        Fields("SKOSU_7").Value = Format(CDec(Row.Item("SKOSU_7")), "#,##0")
        Fields("SDKEI_7").Value = Format(CDec(Row.Item("SDKEI_7")), "#,##0")

        ' Column 8 is the seventh H value minus the seventh S value, e.g. 1,500 - 1,200 gives
        ' "300". A negative result keeps its minus sign.
        Fields("KOSU_8").Value = Format(CDec(Row.Item("HKOSU_7")) - CDec(Row.Item("SKOSU_7")), "#,##0")
        Fields("DKEI_8").Value = Format(CDec(Row.Item("HDKEI_7")) - CDec(Row.Item("SDKEI_7")), "#,##0")

        ' The index advances only after all fields are filled, so the next call's EOF test sees
        ' the next row.
        mintI = mintI + 1

        'Detailをセクションする毎にfalseとする
        eArgs.EOF = False
    End Sub

    Private Sub Detail_Format(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Detail.Format
        '--明細行毎に背景色を交互に変える。
        If (mint背景色Cnt Mod 2) = 0 Then
            Detail.BackColor = System.Drawing.Color.WhiteSmoke
        Else
            Detail.BackColor = System.Drawing.Color.White
        End If
        mint背景色Cnt = mint背景色Cnt + 1
    End Sub

    Private Sub GrpHSUB_Format(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GrpHSUB.Format
        ' Restarting at 1 makes each group's first detail row White, whatever the previous group's
        ' row count was.
        mint背景色Cnt = 1
    End Sub
End Class
