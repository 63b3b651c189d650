''' <summary>
''' Runs RptYA0231_Out over gdtbMain when it opens, after the fetch, and by gintPrintType shows it
''' in the viewer (1), prints it to gstrPrinterNm or the settings' printer (2) or writes the PDF
''' chosen in the file dialog (3). Printing and the PDF close the form by themselves.
''' </summary>
Public Class mFrmRptPrint
    Inherits Form

    Private ReadOnly mViewer As New DataDynamics.ActiveReports.Viewer.Viewer With {.Dock = DockStyle.Fill}
    Friend mrpt As RptYA0231_Out

    Public Sub New()
        Text = "印刷プレビュー"
        ClientSize = New Size(1160, 760)
        StartPosition = FormStartPosition.CenterScreen
        Controls.Add(mViewer)
    End Sub

    Private Sub mFrmRptPrint_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        mrpt = New RptYA0231_Out
        mrpt.Run()
        Select Case gintPrintType
            Case 1
                Text = gHeaderTitle.TrimEnd & " " & Text
                mViewer.Document = mrpt.Document
            Case 2
                mrpt.Document.Print(If(gstrPrinterNm.Trim = "", gstrIniプリンター, gstrPrinterNm.Trim))
            Case 3
                mrpt.Document.ExportPdf(gobjCommDB.mstrCSV_Write_File_Name)
        End Select
    End Sub

    ''' <summary>After printing or the PDF, the dialog closes itself once it shows.</summary>
    Private Sub mFrmRptPrint_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If gintPrintType <> 1 Then DialogResult = DialogResult.OK
    End Sub
End Class
