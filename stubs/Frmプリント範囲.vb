' Stand-in for the common framework's print-range form (gFrmプリント範囲): the item rows, radio and
' check groups laid out from the screen definition, the header and function-key panels, and the
' events through which the host program does its work.
Public Class Frmプリント範囲
    Inherits Form

    Public Event Frmプリント範囲_ShownGo()
    Public Event Frmプリント範囲_Disp_New_Go()
    Public Event Frmプリント範囲_Out(ByVal e As Integer)
    Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
    Public Event Frmプリント範囲_Lost(ByVal e As Integer)
    Public Event Frmプリント範囲_Got(ByVal e As Integer)
    Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
    Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)

    Public mcnnMate As NpgsqlConnection
    Public gobjCommDB As clsCommDB
    Public mstr画面定義_File As String = ""
    Public gudtCommandData() As CommandData
    Public gudtチェックボックス項目Data() As チェックボックス項目Data
    Public gudtラジオボックス項目Data() As チェックボックス項目Data
    Public gudt項目Data() As 項目Data
    Public Fkey(24) As Boolean
    Public mblnChk_Cancel As Boolean
    Public mblnERR_On As Boolean
    Public glngIni担当者 As Long

    Public WithEvents CntHP As New CntHP
    Public WithEvents CntFP As New CntFP
    Public gFrm店舗選択 As New Frm店舗選択
    Public gFrm部門選択 As New Frm部門選択
    Public gFrm仕入選択 As New Frm仕入選択
    Public gFrmメーカー選択 As New Frmメーカー選択
    Public gFrm季節選択 As New Frm季節選択

    Public txt店舗From, txt店舗To, txt年月From, txt年月To, txt日付From, txt日付To, txt大分類From, txt大分類To,
        txt分類From, txt分類To, txt部門From, txt部門To, txt仕入先From, txt仕入先To, txtメーカーFrom, txtメーカーTo,
        txt商品From, txt商品To, txt得意先From, txt得意先To, txt担当者From, txt担当者To, txtクラスFrom, txtクラスTo,
        txt委託From, txt委託To, txtレポートFrom, txtレポートTo, txtレジFrom, txtレジTo, txt品番From, txt品番to,
        txtカラーFrom, txtカラーTo, txtサイズFrom, txtサイズTo, txt季節From, txt季節To, txt年月日From, txt年月日To,
        txt年月日２From, txt年月日２To, txt年月日３From, txt年月日３To, txt年月日４From, txt年月日４To As NnsTextBox.NnsTextBox
    Public lbl年月, lbl仕入先, lbl仕入先から, lbl仕入先NmFrom, lbl仕入先NmTo, lbl仕入先Note,
        lblメーカー, lblメーカーから, lblメーカーNmFrom, lblメーカーNmTo, lblメーカーNote As Label
    Public cbo仕入先from, cbo仕入先To, cboメーカーFrom, cboメーカーTo As ComboBox
    Public rbn1_1, rbn1_2, rbn1_3, rbn1_4, rbn1_5, rbn1_6, rbn1_7, rbn1_8,
        rbn2_1, rbn2_2, rbn2_3, rbn2_4, rbn2_5, rbn2_6, rbn2_7, rbn2_8,
        rbn3_1, rbn3_2, rbn3_3, rbn3_4, rbn3_5, rbn3_6, rbn3_7, rbn3_8 As RadioButton
    Public chk1_1, chk1_2, chk1_3, chk1_4, chk1_5, chk1_6, chk1_7, chk1_8,
        chk2_1, chk2_2, chk2_3, chk2_4, chk2_5, chk2_6, chk2_7, chk2_8 As CheckBox

    ''' <summary>Got/Lost ids of the free-selection items' From boxes; other boxes use the item number.</summary>
    Private Shared ReadOnly mintIds As New Dictionary(Of Integer, Integer) From {{1, 101}, {6, 102}, {7, 103}, {8, 104}, {19, 105}}
    Private ReadOnly mtxt(23, 1) As NnsTextBox.NnsTextBox
    Private ReadOnly mlbl(23, 4) As Label
    Private ReadOnly mlblNote As New Label With {.AutoSize = True, .ForeColor = Color.Red, .Location = New Point(20, 570)}

    Public Sub New()
        ClientSize = New Size(1000, 720) : KeyPreview = True : StartPosition = FormStartPosition.CenterScreen
        Font = New Font("IPAGothic", 9)
        Controls.Add(CntHP) : Controls.Add(CntFP) : Controls.Add(mlblNote)
        For i As Integer = 1 To 23
            For j As Integer = 0 To 1
                mtxt(i, j) = New NnsTextBox.NnsTextBox With {.Visible = False, .Name = "txt" & i & "_" & j}
                Dim intId As Integer = If(j = 0 AndAlso mintIds.ContainsKey(i), mintIds(i), i)
                AddHandler mtxt(i, j).Enter, Sub() RaiseEvent Frmプリント範囲_Got(intId)
                Dim intItem As Integer = i
                AddHandler mtxt(i, j).Leave, Sub()
                                                 sub入力チェック(intItem)
                                                 RaiseEvent Frmプリント範囲_Lost(intId)
                                             End Sub
                AddHandler mtxt(i, j).TextChanged, Sub() RaiseEvent Frmプリント範囲_Txtchg(intId)
                Controls.Add(mtxt(i, j))
            Next
            For j As Integer = 0 To 4
                mlbl(i, j) = New Label With {.Visible = False, .AutoSize = True, .Name = "lbl" & i & "_" & j}
                Controls.Add(mlbl(i, j))
            Next
        Next
        Dim t = mtxt
        txt店舗From = t(1, 0) : txt店舗To = t(1, 1) : txt年月From = t(2, 0) : txt年月To = t(2, 1) : txt日付From = t(3, 0) : txt日付To = t(3, 1)
        txt大分類From = t(4, 0) : txt大分類To = t(4, 1) : txt分類From = t(5, 0) : txt分類To = t(5, 1) : txt部門From = t(6, 0) : txt部門To = t(6, 1)
        txt仕入先From = t(7, 0) : txt仕入先To = t(7, 1) : txtメーカーFrom = t(8, 0) : txtメーカーTo = t(8, 1) : txt商品From = t(9, 0) : txt商品To = t(9, 1)
        txt得意先From = t(10, 0) : txt得意先To = t(10, 1) : txt担当者From = t(11, 0) : txt担当者To = t(11, 1) : txtクラスFrom = t(12, 0) : txtクラスTo = t(12, 1)
        txt委託From = t(13, 0) : txt委託To = t(13, 1) : txtレポートFrom = t(14, 0) : txtレポートTo = t(14, 1) : txtレジFrom = t(15, 0) : txtレジTo = t(15, 1)
        txt品番From = t(16, 0) : txt品番to = t(16, 1) : txtカラーFrom = t(17, 0) : txtカラーTo = t(17, 1) : txtサイズFrom = t(18, 0) : txtサイズTo = t(18, 1)
        txt季節From = t(19, 0) : txt季節To = t(19, 1) : txt年月日From = t(20, 0) : txt年月日To = t(20, 1) : txt年月日２From = t(21, 0) : txt年月日２To = t(21, 1)
        txt年月日３From = t(22, 0) : txt年月日３To = t(22, 1) : txt年月日４From = t(23, 0) : txt年月日４To = t(23, 1)
        lbl年月 = mlbl(2, 0)
        lbl仕入先 = mlbl(7, 0) : lbl仕入先から = mlbl(7, 1) : lbl仕入先NmFrom = mlbl(7, 2) : lbl仕入先NmTo = mlbl(7, 3) : lbl仕入先Note = mlbl(7, 4)
        lblメーカー = mlbl(8, 0) : lblメーカーから = mlbl(8, 1) : lblメーカーNmFrom = mlbl(8, 2) : lblメーカーNmTo = mlbl(8, 3) : lblメーカーNote = mlbl(8, 4)
        cbo仕入先from = fncCombo(7, 0) : cbo仕入先To = fncCombo(7, 1) : cboメーカーFrom = fncCombo(8, 0) : cboメーカーTo = fncCombo(8, 1)
        Dim r(24) As RadioButton, c(16) As CheckBox
        For i As Integer = 1 To 24
            Dim intGrp As Integer = (i - 1) \ 8 + 1, intNo As Integer = (i - 1) Mod 8 + 1
            r(i) = New RadioButton With {.Visible = False, .AutoSize = True, .Name = "rbn" & intGrp & "_" & intNo}
            AddHandler r(i).CheckedChanged, AddressOf subRbn_CheckedChanged
            If i <= 16 Then
                c(i) = New CheckBox With {.Visible = False, .AutoSize = True, .Name = "chk" & intGrp & "_" & intNo}
                AddHandler c(i).CheckedChanged, AddressOf subChk_CheckedChanged
            End If
        Next
        rbn1_1 = r(1) : rbn1_2 = r(2) : rbn1_3 = r(3) : rbn1_4 = r(4) : rbn1_5 = r(5) : rbn1_6 = r(6) : rbn1_7 = r(7) : rbn1_8 = r(8)
        rbn2_1 = r(9) : rbn2_2 = r(10) : rbn2_3 = r(11) : rbn2_4 = r(12) : rbn2_5 = r(13) : rbn2_6 = r(14) : rbn2_7 = r(15) : rbn2_8 = r(16)
        rbn3_1 = r(17) : rbn3_2 = r(18) : rbn3_3 = r(19) : rbn3_4 = r(20) : rbn3_5 = r(21) : rbn3_6 = r(22) : rbn3_7 = r(23) : rbn3_8 = r(24)
        chk1_1 = c(1) : chk1_2 = c(2) : chk1_3 = c(3) : chk1_4 = c(4) : chk1_5 = c(5) : chk1_6 = c(6) : chk1_7 = c(7) : chk1_8 = c(8)
        chk2_1 = c(9) : chk2_2 = c(10) : chk2_3 = c(11) : chk2_4 = c(12) : chk2_5 = c(13) : chk2_6 = c(14) : chk2_7 = c(15) : chk2_8 = c(16)
        mrbn = r : mchk = c
    End Sub
    Private mrbn() As RadioButton
    Private mchk() As CheckBox

    Private Function fncCombo(ByVal i As Integer, ByVal j As Integer) As ComboBox
        Dim cbo As New ComboBox With {.Visible = False, .DropDownStyle = ComboBoxStyle.DropDownList, .Width = 18, .DropDownWidth = 220}
        AddHandler cbo.SelectedIndexChanged, Sub() If cbo.SelectedIndex >= 0 Then mtxt(i, j).Text = Split(CStr(cbo.SelectedItem), " ")(0)
        Controls.Add(cbo)
        Return cbo
    End Function

    ''' <summary>Lays out every item row and group from the definition arrays the host handed in.</summary>
    Private Sub Frmプリント範囲_Load(sender As Object, e As EventArgs) Handles Me.Load
        glngIni担当者 = Val(gobjCommDB.Xml初期設定.Xml担当者)
        For i As Integer = 1 To 23
            sub項目配置(i, gudt項目Data(i))
        Next
        If Val(gobjCommDB.Xml初期設定.Xml処理店舗) <> 99999 Then
            txt店舗From.ReadOnly = True : txt店舗To.Visible = False : mlbl(1, 1).Visible = False
        End If
        For Each i As Integer In mintIds.Keys
            sub選択ボタン(i)
        Next
        sub名称一覧(cbo仕入先from, cbo仕入先To, New clsSiire)
        sub名称一覧(cboメーカーFrom, cboメーカーTo, New clsMaker)
        For g As Integer = 1 To 3 : subGroup配置(gudtラジオボックス項目Data(g), mrbn, (g - 1) * 8) : Next
        For g As Integer = 1 To 2 : subGroup配置(gudtチェックボックス項目Data(g), mchk, (g - 1) * 8) : Next
        sub初期値()
        subFkey_Function()
    End Sub

    ''' <summary>
    ''' Every item's initial From/To (基準日付 today, a fixed store in the store box) and the radio
    ''' and check groups' states from the definition.
    ''' </summary>
    Private Sub sub初期値()
        For i As Integer = 1 To 23
            Dim udt As 項目Data = gudt項目Data(i)
            If i = 16 Then
                mtxt(i, 0).Text = udt.mstrInitFrom.Trim : mtxt(i, 1).Text = udt.mstrInitTo
            ElseIf udt.mintNoteFlag = 2 Then
                mtxt(i, 0).Text = If(udt.mintNnsMaxByte >= 10, Format(Now, "yyyy/MM/dd"), Format(Now, "yyyyMMdd"))
                mtxt(i, 1).Text = mtxt(i, 0).Text
            Else
                mtxt(i, 0).Text = CStr(udt.mlngInitFrom) : mtxt(i, 1).Text = CStr(udt.mlngInitTo)
            End If
        Next
        If Val(gobjCommDB.Xml初期設定.Xml処理店舗) <> 99999 Then txt店舗From.Text = CStr(Val(gobjCommDB.Xml初期設定.Xml処理店舗))
        For g As Integer = 1 To 3 : subGroup初期値(gudtラジオボックス項目Data(g), mrbn, (g - 1) * 8) : Next
        For g As Integer = 1 To 2 : subGroup初期値(gudtチェックボックス項目Data(g), mchk, (g - 1) * 8) : Next
    End Sub

    ''' <summary>F3 中止: the screen starts anew as at its start; then the host places the focus.</summary>
    Private Sub sub中止()
        sub初期値()
        For Each cbo As ComboBox In {cbo仕入先from, cbo仕入先To, cboメーカーFrom, cboメーカーTo} : cbo.SelectedIndex = -1 : Next
        For Each frm As Frm自由選択 In {gFrm店舗選択, gFrm部門選択, gFrm仕入選択, gFrmメーカー選択, gFrm季節選択} : frm.sub選択解除() : Next
        For i As Integer = 1 To 23 : mblnErr(i) = False : mlbl(i, 4).Text = "" : Next
        mblnERR_On = False
        RaiseEvent Frmプリント範囲_Disp_New_Go()
    End Sub

    Private Sub Frmプリント範囲_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        RaiseEvent Frmプリント範囲_ShownGo()
        RaiseEvent Frmプリント範囲_Disp_New_Go()
    End Sub

    Private Sub sub項目配置(ByVal i As Integer, ByVal udt As 項目Data)
        Dim blnShow As Boolean = udt.mintFlag <> 0
        Dim intW As Integer = Math.Max(udt.mintNnsMaxByte, 2) * 8 + 8
        Dim intY As Integer = udt.mintPosY
        mtxt(i, 0).MaxLength = Math.Max(udt.mintNnsMaxByte, 1) : mtxt(i, 1).MaxLength = mtxt(i, 0).MaxLength
        mlbl(i, 0).Text = udt.mstrName.Trim.Replace("*", "") : mlbl(i, 0).Location = New Point(udt.mintPosX - 180, intY + 3)
        mtxt(i, 0).SetBounds(udt.mintPosX, intY, intW, 22)
        mlbl(i, 1).Text = "から" : mlbl(i, 1).Location = New Point(udt.mintPosX + intW + 22, intY + 3)
        mtxt(i, 1).SetBounds(udt.mintPosX + intW + 56, intY, intW, 22)
        mlbl(i, 2).Location = New Point(udt.mintPosX + 2 * intW + 80, intY + 3)
        mlbl(i, 3).Location = New Point(udt.mintPosX + 2 * intW + 230, intY + 3)
        mlbl(i, 4).Location = New Point(udt.mintPosX + 2 * intW + 380, intY + 3)
        mtxt(i, 0).TabIndex = udt.mintIndex * 2 : mtxt(i, 1).TabIndex = udt.mintIndex * 2 + 1
        mlbl(i, 0).Visible = blnShow : mtxt(i, 0).Visible = blnShow : mlbl(i, 4).Visible = blnShow
        mlbl(i, 1).Visible = blnShow AndAlso udt.mintToTxtFlag = 1
        mtxt(i, 1).Visible = mlbl(i, 1).Visible
        mlbl(i, 2).Visible = blnShow : mlbl(i, 3).Visible = mlbl(i, 1).Visible
    End Sub

    Private Sub sub名称一覧(ByVal cboFrom As ComboBox, ByVal cboTo As ComboBox, ByVal objMaster As clsMaster)
        objMaster.mcnnMate = mcnnMate
        For Each row As DataRow In objMaster.fnc一覧_get(CInt(Val(gobjCommDB.Xml初期設定.Xml会社))).Rows
            cboFrom.Items.Add(row("code") & " " & row("name")) : cboTo.Items.Add(row("code") & " " & row("name"))
        Next
        For Each cbo As ComboBox In {cboFrom, cboTo}
            Dim txt As TextBox = mtxt(If(cboFrom Is cbo仕入先from, 7, 8), If(cbo Is cboFrom, 0, 1))
            cbo.SetBounds(txt.Right + 1, txt.Top, 18, 22) : cbo.Visible = txt.Visible : cbo.BringToFront()
        Next
    End Sub

    Private Sub subGroup配置(ByVal udt As チェックボックス項目Data, ByVal btn() As ButtonBase, ByVal intBase As Integer)
        If udt.mintFlag <> 1 Then Exit Sub
        Dim gbx As New GroupBox With {.Text = udt.mstrGbxNm.Trim, .Bounds = New Rectangle(udt.mintLocationX, udt.mintLocationY, udt.mintSizeWidth, udt.mintSizeHeight)}
        Controls.Add(gbx) : gbx.SendToBack()
        For k As Integer = 1 To 8
            Dim obj() As Object = udt.fncButton(k)
            Dim b As ButtonBase = btn(intBase + k)
            gbx.Controls.Add(b)
            b.Text = CStr(obj(3)) : b.Location = New Point(CInt(obj(1)), CInt(obj(2)))
            b.Visible = CBool(obj(0))
        Next
    End Sub

    Private Sub subGroup初期値(ByVal udt As チェックボックス項目Data, ByVal btn() As ButtonBase, ByVal intBase As Integer)
        If udt.mintFlag <> 1 Then Exit Sub
        For k As Integer = 1 To 8
            Dim b As ButtonBase = btn(intBase + k)
            If TypeOf b Is RadioButton Then CType(b, RadioButton).Checked = CBool(udt.fncButton(k)(4)) Else CType(b, CheckBox).Checked = CBool(udt.fncButton(k)(4))
        Next
    End Sub

    Private Sub subRbn_CheckedChanged(sender As Object, e As EventArgs)
        Dim rbn As RadioButton = CType(sender, RadioButton)
        If Not rbn.Checked Then Exit Sub
        Dim intNo As Integer = CInt(rbn.Name.Substring(5))
        Select Case rbn.Name.Substring(3, 1)
            Case "1" : RaiseEvent Frmプリント範囲_Rbn1Chg(intNo)
            Case "2" : RaiseEvent Frmプリント範囲_Rbn2Chg(intNo)
            Case "3" : RaiseEvent Frmプリント範囲_Rbn3Chg(intNo)
        End Select
    End Sub

    Private Sub subChk_CheckedChanged(sender As Object, e As EventArgs)
        Dim chk As CheckBox = CType(sender, CheckBox)
        Dim intNo As Integer = CInt(chk.Name.Substring(5))
        If chk.Name.Substring(3, 1) = "1" Then RaiseEvent Frmプリント範囲_Chk1Chg(intNo) Else RaiseEvent Frmプリント範囲_Chk2chg(intNo)
    End Sub

    ''' <summary>Enables the key buttons that Fkey allows.</summary>
    Public Sub subFkey_Function()
        For i As Integer = 1 To 24
            CntFP.mbtnKey(i).Enabled = Fkey(i)
            CntFP.mbtnKey(i).Visible = CntFP.mcntFPstrB_NAME(i) <> ""
        Next
    End Sub

    ''' <summary>A key raises Frmプリント範囲_Out when Fkey allows it; 13 (担当者) first asks for the operator.</summary>
    Private Sub CntFP_KeyClick(ByVal intKey As Integer) Handles CntFP.KeyClick
        If intKey = 13 AndAlso Fkey(13) Then
            Dim str As String = InputBox("担当者番号を入力してください。", "担当者", Format(glngIni担当者, "00000"))
            Dim lng As Long
            If Long.TryParse(str, lng) AndAlso lng >= 0 AndAlso lng <= 99999 Then
                glngIni担当者 = lng
                CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
                CntHP.mcntHP_Disp()
            End If
        End If
        If Fkey(intKey) Then RaiseEvent Frmプリント範囲_Out(intKey)
        If intKey = 3 AndAlso Fkey(3) Then sub中止()
        ' a dialog the key opened took the keyboard focus; without a window manager nothing gives it back
        If Visible AndAlso ActiveControl IsNot Nothing Then ActiveControl.Focus()
    End Sub

    Private Sub Frmプリント範囲_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode >= Keys.F1 AndAlso e.KeyCode <= Keys.F12 Then
            e.Handled = True
            CntFP_KeyClick(e.KeyCode - Keys.F1 + 1 + If(e.Shift, 12, 0))
        ElseIf e.KeyCode = Keys.Enter AndAlso TypeOf ActiveControl Is NnsTextBox.NnsTextBox Then
            RaiseEvent Frmプリント範囲_TxtIn(0)
            SelectNextControl(ActiveControl, True, True, True, True)
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' An item whose flag is 10 or 11 offers its selection form through a 選択 button in place of
    ''' From/To; the button takes the item's Got id, and hides once the item's From box shows.
    ''' </summary>
    Private Sub sub選択ボタン(ByVal i As Integer)
        Dim btn As New Button With {.Text = "選択", .Bounds = New Rectangle(mtxt(i, 0).Left, mtxt(i, 0).Top - 2, 80, 26), .Name = "btnSel" & i}
        Dim sub表示 As Action = Sub() btn.Visible = (gudt項目Data(i).mintFlag = 10 OrElse gudt項目Data(i).mintFlag = 11) AndAlso Not mtxt(i, 0).Visible
        AddHandler mtxt(i, 0).VisibleChanged, Sub() sub表示()
        AddHandler btn.Enter, Sub() RaiseEvent Frmプリント範囲_Got(mintIds(i))
        AddHandler btn.Click, Sub()
                                  If mblnGot選択 Then mblnGot選択 = False : Exit Sub
                                  Dim objMaster As clsMaster = Nothing
                                  Dim frm As Frm自由選択 = Nothing
                                  Select Case i
                                      Case 1 : frm = gFrm店舗選択 : objMaster = New clsTenpo
                                      Case 6 : frm = gFrm部門選択 : objMaster = New clsBumon
                                      Case 7 : frm = gFrm仕入選択 : objMaster = New clsSiire
                                      Case 8 : frm = gFrmメーカー選択 : objMaster = New clsMaker
                                      Case Else : frm = gFrm季節選択 : objMaster = New clsKisetu
                                  End Select
                                  objMaster.mcnnMate = mcnnMate
                                  frm.sub表示(objMaster, CInt(Val(gobjCommDB.Xml初期設定.Xml会社)))
                              End Sub
        Controls.Add(btn)
        If gudt項目Data(i).mintFlag = 10 OrElse gudt項目Data(i).mintFlag = 11 Then
            mtxt(i, 0).Visible = False : mtxt(i, 1).Visible = False : mlbl(i, 1).Visible = False : mlbl(i, 3).Visible = False
        End If
        sub表示()
    End Sub
    Private mblnGot選択 As Boolean
    Private ReadOnly mblnErr(23) As Boolean

    ''' <summary>
    ''' Checks an item's shown boxes: a number within 0 (or a negative initial From) and the item's
    ''' limit, a real date for date items, and From not above To. An error sets mblnERR_On and shows
    ''' the item's note; mending it clears both.
    ''' </summary>
    Private Sub sub入力チェック(ByVal i As Integer)
        Dim udt As 項目Data = gudt項目Data(i)
        Dim blnErr As Boolean = False
        Dim objVal(1) As IComparable
        For j As Integer = 0 To 1
            If Not mtxt(i, j).Visible Then Continue For
            Dim str As String = mtxt(i, j).Text.Trim
            Dim lng As Long, dte As Date
            If i = 16 Then
                objVal(j) = str
            ElseIf udt.mintNoteFlag = 2 Then
                If Date.TryParseExact(str, {"yyyy/MM/dd", "yyyyMMdd", "yyyy/MM", "yyyyMM"}, Nothing, Globalization.DateTimeStyles.None, dte) Then objVal(j) = dte Else blnErr = True
            ElseIf Long.TryParse(str, lng) AndAlso lng <= udt.mlngInitTo AndAlso lng >= Math.Min(0, udt.mlngInitFrom) Then
                objVal(j) = lng
            Else
                blnErr = True
            End If
        Next
        If Not blnErr AndAlso objVal(0) IsNot Nothing AndAlso objVal(1) IsNot Nothing AndAlso objVal(0).CompareTo(objVal(1)) > 0 Then blnErr = True
        mblnErr(i) = blnErr
        mlbl(i, 4).ForeColor = Color.Red
        mlbl(i, 4).Text = If(blnErr, udt.mstrMemo1.Trim, "")
        mblnERR_On = mblnErr.Contains(True)
    End Sub

    Public Sub Sub店舗自由選択()
        gFrm店舗選択.sub表示(New clsTenpo With {.mcnnMate = mcnnMate}, CInt(Val(gobjCommDB.Xml初期設定.Xml会社)))
    End Sub

    Public Sub Sub季節自由選択()
        mblnGot選択 = ActiveControl IsNot Nothing AndAlso ActiveControl.Name = "btnSel19"
        gFrm季節選択.sub表示(New clsKisetu With {.mcnnMate = mcnnMate}, CInt(Val(gobjCommDB.Xml初期設定.Xml会社)))
    End Sub
End Class
