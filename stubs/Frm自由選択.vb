' Stand-ins for the common framework's free-selection forms: the codes and names of a master with
' ticks; OK keeps the ticks.

Public Structure 選択Data
    Public intCd As Integer
    Public strNm As String
    Public blnSEL As Boolean
    Public ReadOnly Property blnTSEL As Boolean
        Get
            Return blnSEL
        End Get
    End Property
    Public ReadOnly Property blnBSEL As Boolean
        Get
            Return blnSEL
        End Get
    End Property
End Structure

Public Class Frm自由選択
    Inherits Form
    Public mudtSET() As 選択Data = {}
    Private ReadOnly mlst As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}
    Private WithEvents mbtnOK As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}

    Public Sub New(ByVal strTitle As String)
        Text = strTitle : ClientSize = New Size(320, 400) : StartPosition = FormStartPosition.CenterParent
        Controls.Add(mlst) : Controls.Add(mbtnOK) : AcceptButton = mbtnOK
    End Sub

    ''' <summary>Lists the master once, then lets the user tick codes.</summary>
    Public Sub sub表示(ByVal objMaster As clsMaster, ByVal intKaisya As Integer)
        If mudtSET.Length = 0 Then
            Dim dtb As DataTable = objMaster.fnc一覧_get(intKaisya)
            ReDim mudtSET(dtb.Rows.Count - 1)
            For i As Integer = 0 To dtb.Rows.Count - 1
                mudtSET(i).intCd = CInt(dtb.Rows(i)("code")) : mudtSET(i).strNm = CStr(dtb.Rows(i)("name"))
                mlst.Items.Add(Format(mudtSET(i).intCd, "#0") & "  " & mudtSET(i).strNm)
            Next
        End If
        If ShowDialog() = DialogResult.OK Then
            For i As Integer = 0 To mudtSET.Length - 1 : mudtSET(i).blnSEL = mlst.GetItemChecked(i) : Next
        End If
    End Sub

    ''' <summary>Clears every tick (F3 中止).</summary>
    Public Sub sub選択解除()
        For i As Integer = 0 To mudtSET.Length - 1 : mudtSET(i).blnSEL = False : mlst.SetItemChecked(i, False) : Next
    End Sub
End Class

Public Class Frm店舗選択 : Inherits Frm自由選択
    Public Sub New()
        MyBase.New("店舗選択")
    End Sub
    Public ReadOnly Property mintTenpo_Max As Integer
        Get
            Return mudtSET.Length
        End Get
    End Property
    Public ReadOnly Property mudtTENPO_SET As 選択Data()
        Get
            Return mudtSET
        End Get
    End Property
End Class

Public Class Frm部門選択 : Inherits Frm自由選択
    Public Sub New()
        MyBase.New("部門選択")
    End Sub
    Public ReadOnly Property mintBumon_Max As Integer
        Get
            Return mudtSET.Length
        End Get
    End Property
    Public ReadOnly Property mudtBUMON_SET As 選択Data()
        Get
            Return mudtSET
        End Get
    End Property
End Class

Public Class Frm仕入選択 : Inherits Frm自由選択
    Public Sub New()
        MyBase.New("仕入先選択")
    End Sub
    Public ReadOnly Property mintSiire_Max As Integer
        Get
            Return mudtSET.Length
        End Get
    End Property
    Public ReadOnly Property mudtSiire_SET As 選択Data()
        Get
            Return mudtSET
        End Get
    End Property
End Class

Public Class Frmメーカー選択 : Inherits Frm自由選択
    Public Sub New()
        MyBase.New("ブランド選択")
    End Sub
    Public ReadOnly Property mintmaker_Max As Integer
        Get
            Return mudtSET.Length
        End Get
    End Property
    Public ReadOnly Property mudtmaker_SET As 選択Data()
        Get
            Return mudtSET
        End Get
    End Property
End Class

Public Class Frm季節選択 : Inherits Frm自由選択
    Public Sub New()
        MyBase.New("季節選択")
    End Sub
    Public ReadOnly Property mintKisetu_Max As Integer
        Get
            Return mudtSET.Length
        End Get
    End Property
    Public ReadOnly Property mudtKISETU_SET As 選択Data()
        Get
            Return mudtSET
        End Get
    End Property
End Class
