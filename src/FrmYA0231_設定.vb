''' <summary>
''' F17 設定: edits the screen definition's printer (Xmlプリンター, header slot 11 and the printer of
''' 即印字) and saves the definition file in Shift_JIS, the encoding subXml_画面定義_Read reads.
''' キャンセル leaves the file as it was.
''' </summary>
Public Class FrmYA0231_設定
    Inherits Form

    Private ReadOnly mtxtプリンター As New TextBox With {.Location = New Point(110, 20), .Width = 260, .Name = "txtPrinter"}
    Private WithEvents mbtn保存 As New Button With {.Text = "保存", .Location = New Point(200, 60), .Name = "btnSave"}
    Private ReadOnly mbtnキャンセル As New Button With {.Text = "キャンセル", .Location = New Point(290, 60), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = gstrPGMID & " 設定"
        ClientSize = New Size(390, 100)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        Controls.Add(New Label With {.Text = "プリンター", .Location = New Point(20, 23), .AutoSize = True})
        Controls.Add(mtxtプリンター) : Controls.Add(mbtn保存) : Controls.Add(mbtnキャンセル)
        CancelButton = mbtnキャンセル
        mtxtプリンター.Text = My.Forms.mFrmYA0231.mXml画面定義.Xmlプリンター
    End Sub

    Private Sub mbtn保存_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mbtn保存.Click
        Dim udt As mFrmYA0231.XmlData = My.Forms.mFrmYA0231.mXml画面定義
        udt.Xmlプリンター = mtxtプリンター.Text.Trim
        Using sw As New System.IO.StreamWriter(gstrAPL_PATH & gFrmプリント範囲.mstr画面定義_File, False, System.Text.Encoding.GetEncoding("Shift_JIS"))
            Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(mFrmYA0231.XmlData))
            serializer.Serialize(sw, udt)
        End Using
        My.Forms.mFrmYA0231.mXml画面定義 = udt
        gstrPrinterNm = udt.Xmlプリンター
        DialogResult = DialogResult.OK
    End Sub
End Class
