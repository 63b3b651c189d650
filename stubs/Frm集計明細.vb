' Stand-in for the common framework's aggregation form (gFrm集計明細): it sums orders (取得 66) or
' purchases (取得 53) under the filters set in gPara基本 and the free-selection sets, grouped by
' the levels in intGroup, into gudtOutTable_1, with a progress window and a 中止 button.
Public Class Frm集計明細
    Inherits Form

    Public Structure Para基本
        Public blnWhereFlag As Boolean
        Public lngFrom As Long
        Public lngTo As Long
        ''' <summary>Grouping level from 0; -1 is not grouped.</summary>
        Public intGroup As Integer
    End Structure
    Public Structure Para取得
        Public blnGetFlag As Boolean
    End Structure

    Public gcnnMate As NpgsqlConnection
    Public gPara基本(40) As Para基本
    Public gPara取得(70) As Para取得
    Public gPara明細(10) As Para取得
    Public gintDataTableNo As Integer
    Public gintBaraType As Integer
    Public gblnFrmDisp As Boolean
    Public gintTanaDate As Integer
    Public gblnTanaJanFlag As Boolean
    Public gstrHINBANFrom As String = ""
    Public gstrHINBANTo As String = ""
    Public gblnCancel As Boolean
    Public gudtOutTable_1 As New DataTable

    Public mblnTenpoFree, mblnBumonFree, mblnSiireFree, mblnMakerFree, mblnKisetuFree As Boolean
    Public mudtTENPO_SET(), mudtBUMON_SET(), mudtSIIRE_SET(), mudtMAKER_SET(), mudtKISETU_SET() As Integer
    Public mintTENPO_Free_MAX, mintBUMON_Free_MAX, mintSIIRE_Free_MAX, mintMAKER_Free_MAX, mintKISETU_Free_MAX As Integer

    ''' <summary>gPara基本 index → column of t_hacyu / t_siire (26 品番 is text).</summary>
    Private Shared ReadOnly mstrColumns As New Dictionary(Of Integer, String) From {
        {3, "tenpo"}, {4, "daibunrui"}, {5, "bunrui"}, {6, "bumon"}, {7, "siire"}, {8, "maker"},
        {9, "class"}, {10, "syohn"}, {11, "tanto"}, {12, "tokui"}, {20, "regi"}, {27, "color"},
        {28, "size"}, {29, "kisetu"}}
    Private Shared ReadOnly mstrGroups() As String = {"GTENPO", "GSIIRE", "GMAKER", "GBUMON"}
    Private Shared ReadOnly mintGroupPara() As Integer = {3, 7, 8, 6}

    Private WithEvents mbtn中止 As New Button With {.Text = "中止", .Location = New Point(110, 60), .Size = New Size(80, 28)}
    Private WithEvents mtmr As New Timer With {.Interval = 100}
    Private mtask As Threading.Tasks.Task(Of DataTable)

    Public Sub New()
        Text = "集計中"
        ClientSize = New Size(300, 100)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ControlBox = False
        Controls.Add(New Label With {.Text = "集計しています…", .Location = New Point(20, 20), .AutoSize = True})
        Controls.Add(mbtn中止)
        subPara_new()
    End Sub

    ''' <summary>Clears every parameter and selection set.</summary>
    Public Sub subPara_new()
        For i As Integer = 0 To gPara基本.GetUpperBound(0)
            gPara基本(i) = New Para基本 With {.intGroup = -1}
        Next
        ReDim gPara取得(70) : ReDim gPara明細(10)
        gstrHINBANFrom = "" : gstrHINBANTo = ""
        mblnTenpoFree = False : mblnBumonFree = False : mblnSiireFree = False : mblnMakerFree = False : mblnKisetuFree = False
        mudtTENPO_SET = {} : mudtBUMON_SET = {} : mudtSIIRE_SET = {} : mudtMAKER_SET = {} : mudtKISETU_SET = {}
        mintTENPO_Free_MAX = 0 : mintBUMON_Free_MAX = 0 : mintSIIRE_Free_MAX = 0 : mintMAKER_Free_MAX = 0 : mintKISETU_Free_MAX = 0
    End Sub

    Private Sub Frm集計明細_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        gblnCancel = False
        Dim cmd As NpgsqlCommand = fncCommand()
        mtask = Threading.Tasks.Task.Run(Function() fncExecute(cmd))
        mtmr.Start()
    End Sub

    Private Sub mtmr_Tick(sender As Object, e As EventArgs) Handles mtmr.Tick
        If Not mtask.IsCompleted Then Exit Sub
        mtmr.Stop()
        gudtOutTable_1 = mtask.Result
        Close()
    End Sub

    ''' <summary>中止: the result is dropped and the caller sees gblnCancel.</summary>
    Private Sub mbtn中止_Click(sender As Object, e As EventArgs) Handles mbtn中止.Click
        mtmr.Stop()
        gblnCancel = True
        Close()
    End Sub

    Private Shared Function fncExecute(ByVal cmd As NpgsqlCommand) As DataTable
        Dim dtb As New DataTable
        Using rd = cmd.ExecuteReader()
            dtb.Load(rd)
        End Using
        Return dtb
    End Function

    ''' <summary>The query for the requested figures, every filter as a parameter.</summary>
    Private Function fncCommand() As NpgsqlCommand
        Dim cmd As New NpgsqlCommand With {.Connection = gcnnMate}
        Dim strTable As String = "t_hacyu", strKosu As String = "HACYU_S", intDate As Integer = 38
        If gPara取得(53).blnGetFlag Then strTable = "t_siire" : strKosu = "SIRALL" : intDate = 39
        Dim lstWhere As New List(Of String)
        Dim lstGroup As New List(Of String)
        Dim strSelect As String = ""
        If gPara基本(intDate).blnWhereFlag Then
            lstWhere.Add("hdate BETWEEN @df AND @dt")
            cmd.Parameters.AddWithValue("df", gPara基本(intDate).lngFrom)
            cmd.Parameters.AddWithValue("dt", gPara基本(intDate).lngTo)
        End If
        For Each kv In mstrColumns
            If gPara基本(kv.Key).blnWhereFlag AndAlso Not fnc自由選択(kv.Key) Then
                lstWhere.Add(kv.Value & " BETWEEN @f" & kv.Key & " AND @t" & kv.Key)
                cmd.Parameters.AddWithValue("f" & kv.Key, gPara基本(kv.Key).lngFrom)
                cmd.Parameters.AddWithValue("t" & kv.Key, gPara基本(kv.Key).lngTo)
            End If
        Next
        If gPara基本(26).blnWhereFlag Then
            lstWhere.Add("hinban BETWEEN @hf AND @ht")
            cmd.Parameters.AddWithValue("hf", gstrHINBANFrom)
            cmd.Parameters.AddWithValue("ht", gstrHINBANTo)
        End If
        sub自由選択(cmd, lstWhere, mblnTenpoFree, "tenpo", mudtTENPO_SET, mintTENPO_Free_MAX)
        sub自由選択(cmd, lstWhere, mblnBumonFree, "bumon", mudtBUMON_SET, mintBUMON_Free_MAX)
        sub自由選択(cmd, lstWhere, mblnSiireFree, "siire", mudtSIIRE_SET, mintSIIRE_Free_MAX)
        sub自由選択(cmd, lstWhere, mblnMakerFree, "maker", mudtMAKER_SET, mintMAKER_Free_MAX)
        sub自由選択(cmd, lstWhere, mblnKisetuFree, "kisetu", mudtKISETU_SET, mintKISETU_Free_MAX)
        Dim lstOrder As New List(Of KeyValuePair(Of Integer, String))
        For i As Integer = 0 To mstrGroups.Length - 1
            Dim intLevel As Integer = gPara基本(mintGroupPara(i)).intGroup
            If intLevel >= 0 Then
                strSelect &= mstrColumns(mintGroupPara(i)) & " AS " & mstrGroups(i) & ", "
                lstOrder.Add(New KeyValuePair(Of Integer, String)(intLevel, mstrGroups(i)))
            Else
                strSelect &= "0 AS " & mstrGroups(i) & ", "
            End If
        Next
        lstOrder.Sort(Function(a, b) a.Key.CompareTo(b.Key))
        For Each kv In lstOrder : lstGroup.Add(kv.Value) : Next
        cmd.CommandText = "SELECT " & strSelect & "COALESCE(SUM(kosu),0) AS " & strKosu & "_KOSU, COALESCE(SUM(dkei),0) AS " &
            strKosu & "_DKEI FROM " & strTable &
            If(lstWhere.Count > 0, " WHERE " & String.Join(" AND ", lstWhere), "") &
            If(lstGroup.Count > 0, " GROUP BY " & String.Join(", ", lstGroup) & " ORDER BY " & String.Join(", ", lstGroup), "")
        Return cmd
    End Function

    Private Function fnc自由選択(ByVal intPara As Integer) As Boolean
        Select Case intPara
            Case 3 : Return mblnTenpoFree
            Case 6 : Return mblnBumonFree
            Case 7 : Return mblnSiireFree
            Case 8 : Return mblnMakerFree
            Case 29 : Return mblnKisetuFree
        End Select
        Return False
    End Function

    ''' <summary>A free selection keeps only the ticked codes; none ticked keeps nothing.</summary>
    Private Shared Sub sub自由選択(ByVal cmd As NpgsqlCommand, ByVal lstWhere As List(Of String), ByVal blnFree As Boolean,
                               ByVal strColumn As String, ByVal intSet() As Integer, ByVal intMax As Integer)
        If Not blnFree Then Exit Sub
        Dim lngCodes(intMax - 1) As Long
        For i As Integer = 0 To intMax - 1 : lngCodes(i) = intSet(i) : Next
        lstWhere.Add(strColumn & " = ANY(@s" & strColumn & ")")
        cmd.Parameters.AddWithValue("s" & strColumn, lngCodes)
    End Sub
End Class
