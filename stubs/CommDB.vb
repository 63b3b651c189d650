' Stand-in for the common framework's shared class (gobjCommDB): the settings file, the database
' connection, the server date, the message table, the file dialog and the Shift_JIS file writer.

''' <summary>The settings file INI\Setting.xml. Xmlオラクル holds the connection string.</summary>
Public Class Xml初期設定Data
    Public Xml会社 As String = "1"
    Public Xml店舗 As String = "1"
    Public Xml名称 As String = ""
    Public Xml端末 As String = "1"
    Public Xml端末名称 As String = ""
    Public Xml担当者 As String = "00000"
    Public Xml複数起動 As String = "0"
    Public Xmlオラクル As String = ""
    Public XmlCSV_READ_PATH As String = ""
    Public XmlCSV_READ_PATHLast As String = ""
    Public XmlCSV_READ_Last As String = "0"
    Public XmlCSV_WRITE_PATH As String = ""
    Public XmlCSV_WRITE_PATHLast As String = ""
    Public XmlCSV_WRITE_Last As String = "0"
    Public XmlEXCEL_PATH As String = ""
    Public XmlPDF_PATH As String = ""
    Public XmlLOG_PATH As String = ""
    Public XmlLOG As String = "0"
    Public Xml端末Level As String = "0"
    Public Xml担当Level As String = "0"
    Public XmlメンテMode As String = "0"
    Public Xml実行チェック As String = "False"
    Public XmlSuperPassWord As String = "0"
    Public XmlPrintNo As String = "0"
    Public Xml検索 As String = "0"
    Public Xml処理店舗 As String = "99999"
    Public Xmlプリンター As String = ""
    Public Xml週開始曜日 As String = "0"
    Public Xml下代表示 As String = "0"
    Public XmlTotalPage As String = "0"
End Class

Public Class clsCommDB
    Public Xml初期設定 As New Xml初期設定Data
    Public mstrPATH As String = ""
    Public mcnnMate As NpgsqlConnection
    Public mintSYSDATE As Integer
    Public mintSYSDATE_Time As Integer
    Public mstrMsg_1 As String = ""
    Public mintPrintSEQ_999 As Integer

    Public mstrCSV_Write_Title As String = ""
    Public mstrCSV_Write_Path As String = ""
    Public mstrCSV_Write_Name As String = ""
    Public mstrCSV_Write_Filter As String = ""
    Public mstrCSV_Write_Filter_Chk As String = ""
    Public mstrCSV_Write_File_Name As String = ""
    Public mintCSV_Write_Status As Integer

    Private Const mstr設定_File As String = "\INI\Setting.xml"
    Private ReadOnly mencSJIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    Private ReadOnly mSerializer As New System.Xml.Serialization.XmlSerializer(GetType(Xml初期設定Data))

    ''' <summary>Reads the settings file under mstrPATH; False when it is missing or broken.</summary>
    Public Function pfc共通開始(ByVal objForm As Object) As Boolean
        Try
            Using sr As New StreamReader(mstrPATH & mstr設定_File, mencSJIS)
                Xml初期設定 = CType(mSerializer.Deserialize(sr), Xml初期設定Data)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Writes the settings back to the file they were read from.</summary>
    Public Sub psb共通終了()
        Using sw As New StreamWriter(mstrPATH & mstr設定_File, False, mencSJIS)
            mSerializer.Serialize(sw, Xml初期設定)
        End Using
    End Sub

    Public Function pfcDBOpen() As Boolean
        Try
            mcnnMate = New NpgsqlConnection(Xml初期設定.Xmlオラクル)
            mcnnMate.Open()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>The server's date (yyyyMMdd) and time (HHmmss).</summary>
    Public Sub pfcGetSysdate()
        Using cmd As New NpgsqlCommand("SELECT to_char(now(),'YYYYMMDD')::int, to_char(now(),'HH24MISS')::int", mcnnMate)
            Using rd = cmd.ExecuteReader()
                rd.Read()
                mintSYSDATE = rd.GetInt32(0)
                mintSYSDATE_Time = rd.GetInt32(1)
            End Using
        End Using
    End Sub

    ''' <summary>The first message numbered from intFrom to intTo goes to mstrMsg_1.</summary>
    Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
        Using cmd As New NpgsqlCommand("SELECT msg FROM m_msg WHERE msg_no BETWEEN @f AND @t ORDER BY msg_no", mcnnMate)
            cmd.Parameters.AddWithValue("f", intFrom)
            cmd.Parameters.AddWithValue("t", intTo)
            Dim obj As Object = cmd.ExecuteScalar()
            If obj Is Nothing Then Return False
            mstrMsg_1 = CStr(obj)
            Return True
        End Using
    End Function

    ''' <summary>
    ''' Asks for the file to write. Status 0: chosen (its folder goes back into mstrCSV_Write_Path);
    ''' 1: cancelled; 2: a name not ending in mstrCSV_Write_Filter_Chk.
    ''' </summary>
    Public Sub pfcCSV_Write_Main()
        Using dlg As New SaveFileDialog
            dlg.Title = mstrCSV_Write_Title
            dlg.Filter = mstrCSV_Write_Filter
            dlg.FileName = mstrCSV_Write_Name
            If mstrCSV_Write_Path <> "" AndAlso Directory.Exists(mstrCSV_Write_Path) Then dlg.InitialDirectory = mstrCSV_Write_Path
            If dlg.ShowDialog() <> DialogResult.OK Then
                mintCSV_Write_Status = 1
            ElseIf Not dlg.FileName.ToUpper.EndsWith(mstrCSV_Write_Filter_Chk.ToUpper) Then
                mintCSV_Write_Status = 2
            Else
                mstrCSV_Write_File_Name = dlg.FileName
                mstrCSV_Write_Path = Path.GetDirectoryName(dlg.FileName)
                mintCSV_Write_Status = 0
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Writes to mstrCSV_Write_File_Name in Shift_JIS: False starts a new file with the text as
    ''' given, True appends the text as a line.
    ''' </summary>
    Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strData As String) As Boolean
        Try
            Using sw As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, mencSJIS)
                If blnAppend Then sw.WriteLine(strData) Else sw.Write(strData)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
