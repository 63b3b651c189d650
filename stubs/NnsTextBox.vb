' Stand-in for the NnsTextBox control library: the range form's text box.
Namespace NnsTextBox
    Public Class NnsTextBox
        Inherits System.Windows.Forms.TextBox
    End Class
End Namespace
