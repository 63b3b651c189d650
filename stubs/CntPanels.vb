' Stand-ins for the common framework's header panel (CntHP) and function-key panel (CntFP) of the
' print-range form.

''' <summary>Header: title, name, version, store, terminal, operator and printer slots.</summary>
Public Class CntHP
    Inherits Panel
    Public mcntHP_NAME(11) As String
    Private ReadOnly mlbl(11) As Label

    Public Sub New()
        Height = 60 : Dock = DockStyle.Top : BackColor = Color.Navy
        Dim intX() As Integer = {10, 10, 900, 420, 490, 560, 630, 700, 770, 0, 0, 840}
        For i As Integer = 0 To 11
            mlbl(i) = New Label With {.AutoSize = True, .ForeColor = Color.White, .Location = New Point(intX(i), If(i = 0 OrElse i = 2, 4, 36)), .Name = "lblHP" & i}
            If i = 0 Then mlbl(i).Font = New Font(Font.FontFamily, 14, FontStyle.Bold)
            Controls.Add(mlbl(i))
        Next
        mcntHP_Init()
    End Sub

    Public Sub mcntHP_Init()
        For i As Integer = 0 To 11 : mcntHP_NAME(i) = "" : Next
    End Sub

    Public Sub mcntHP_Disp()
        For i As Integer = 0 To 11 : mlbl(i).Text = mcntHP_NAME(i) : Next
    End Sub
End Class

''' <summary>Function keys F1 to F12 and Shift+F1 to F12 (13 to 24), a message and a progress bar.</summary>
Public Class CntFP
    Inherits Panel
    Public mcntFPintF_FUNC(24) As Boolean
    Public mcntFPstrL_NAME(24) As String
    Public mcntFPstrB_NAME(24) As String
    Public mcntFPcolBColor(24) As Color
    Public mcntFPcolFColor(24) As Color
    Public mcntFPstrMsg As String = ""
    Public mcntFPintPbar(1) As Integer
    Public ReadOnly mbtnKey(24) As Button
    Private ReadOnly mlblMsg As New Label With {.Location = New Point(4, 4), .Size = New Size(700, 20), .Name = "lblMsg"}
    Private ReadOnly mpbr As New ProgressBar With {.Location = New Point(720, 4), .Size = New Size(270, 18)}

    Public Event KeyClick(ByVal intKey As Integer)

    Public Sub New()
        Height = 110 : Dock = DockStyle.Bottom
        Controls.Add(mlblMsg) : Controls.Add(mpbr)
        For i As Integer = 1 To 24
            Dim intKey As Integer = i
            mbtnKey(i) = New Button With {.Size = New Size(80, 38), .Name = "btnF" & i,
                .Location = New Point(4 + ((i - 1) Mod 12) * 82 + ((i - 1) Mod 12) \ 4 * 6, If(i <= 12, 28, 68))}
            AddHandler mbtnKey(i).Click, Sub() RaiseEvent KeyClick(intKey)
            Controls.Add(mbtnKey(i))
        Next
        mcntFP_Init()
    End Sub

    Public Sub mcntFP_Init()
        For i As Integer = 0 To 24
            mcntFPintF_FUNC(i) = False : mcntFPstrL_NAME(i) = "" : mcntFPstrB_NAME(i) = ""
            mcntFPcolBColor(i) = SystemColors.Control : mcntFPcolFColor(i) = Color.Black
        Next
    End Sub

    ''' <summary>1: the keys; 5: the message; 6: the progress bar (max, value).</summary>
    Public Sub cntsubFP_Disp(ByVal intType As Integer)
        Select Case intType
            Case 1
                For i As Integer = 1 To 24
                    mbtnKey(i).Text = If(mcntFPstrB_NAME(i) = "", "", mcntFPstrL_NAME(i).Trim & If(i > 12, "(S)", "") & vbCrLf & mcntFPstrB_NAME(i))
                    mbtnKey(i).BackColor = mcntFPcolBColor(i) : mbtnKey(i).ForeColor = mcntFPcolFColor(i)
                Next
            Case 5
                mlblMsg.Text = mcntFPstrMsg
            Case 6
                mpbr.Maximum = Math.Max(mcntFPintPbar(0), 1)
                mpbr.Value = Math.Min(Math.Max(mcntFPintPbar(1), 0), mpbr.Maximum)
        End Select
        Refresh()
    End Sub
End Class
