' Stand-ins for the common framework's master classes. Each shares the host's connection and
' common object; the name masters answer a code's name from their table.

Public Class clsMaster
    Public mcnnMate As NpgsqlConnection
    Public mobjcommDB As clsCommDB
    Protected mstrTable As String

    ''' <summary>The name of a code in this master for the company, or "" when there is none.</summary>
    Public Function fnc名称_get(ByVal intKaisya As Integer, ByVal lngCode As Long) As String
        Using cmd As New NpgsqlCommand("SELECT name FROM " & mstrTable & " WHERE kaisya = @k AND code = @c", mcnnMate)
            cmd.Parameters.AddWithValue("k", intKaisya)
            cmd.Parameters.AddWithValue("c", lngCode)
            Dim obj As Object = cmd.ExecuteScalar()
            Return If(obj Is Nothing, "", CStr(obj))
        End Using
    End Function

    ''' <summary>Every code and name of this master for the company, in code order.</summary>
    Public Function fnc一覧_get(ByVal intKaisya As Integer) As DataTable
        Dim dtb As New DataTable
        Using cmd As New NpgsqlCommand("SELECT code, name FROM " & mstrTable & " WHERE kaisya = @k ORDER BY code", mcnnMate)
            cmd.Parameters.AddWithValue("k", intKaisya)
            Using rd = cmd.ExecuteReader()
                dtb.Load(rd)
            End Using
        End Using
        Return dtb
    End Function
End Class

Public Class clsTenpo : Inherits clsMaster
    Public Sub New()
        mstrTable = "m_tenpo"
    End Sub
End Class
Public Class clsBumon : Inherits clsMaster
    Public Sub New()
        mstrTable = "m_bumon"
    End Sub
End Class
Public Class clsSiire : Inherits clsMaster
    Public Sub New()
        mstrTable = "m_siire"
    End Sub
End Class
Public Class clsMaker : Inherits clsMaster
    Public Sub New()
        mstrTable = "m_maker"
    End Sub
End Class
Public Class clsKisetu : Inherits clsMaster
    Public Sub New()
        mstrTable = "m_kisetu"
    End Sub
End Class
Public Class clsBunri : Inherits clsMaster
End Class
Public Class clsTanto : Inherits clsMaster
End Class
Public Class clsSyohn_h : Inherits clsMaster
End Class
Public Class clsSyohn : Inherits clsMaster
    Public mintSyohnTenpoLock As Integer
End Class

''' <summary>The system master: 期首 month and closing day per company.</summary>
Public Class clsSystm
    Public Structure SYSTM_Data
        Public mintKAISYA As Integer
        Public mintHAJIME As Integer
        Public mintSIME As Integer
    End Structure
    Public mcnnMate As NpgsqlConnection
    Public mudtSYSTM(0) As SYSTM_Data

    Public Sub subシステム_Clear_All()
        ReDim mudtSYSTM(0)
    End Sub

    Public Function fncシステム_get() As Boolean
        Using cmd As New NpgsqlCommand("SELECT hajime, sime FROM m_systm WHERE kaisya = @k", mcnnMate)
            cmd.Parameters.AddWithValue("k", mudtSYSTM(0).mintKAISYA)
            Using rd = cmd.ExecuteReader()
                If Not rd.Read() Then Return False
                mudtSYSTM(0).mintHAJIME = rd.GetInt32(0)
                mudtSYSTM(0).mintSIME = rd.GetInt32(1)
            End Using
        End Using
        Return True
    End Function
End Class

''' <summary>The name master: a name and a value per company, main and sub code.</summary>
Public Class clsSNAME
    Public Structure SNAME_Data
        Public mintKAISYA As Integer
        Public mintMAIN As Integer
        Public mlngSUB As Long
        Public mstrNAME As String
        Public mdecVALUE1 As Decimal
    End Structure
    Public mcnnMate As NpgsqlConnection
    Public mobjcommDB As clsCommDB
    Public mudtSNAME(0) As SNAME_Data

    Public Function fncその他名_get() As Boolean
        Using cmd As New NpgsqlCommand("SELECT name, value1 FROM m_sname WHERE kaisya = @k AND main = @m AND sub = @s", mcnnMate)
            cmd.Parameters.AddWithValue("k", mudtSNAME(0).mintKAISYA)
            cmd.Parameters.AddWithValue("m", mudtSNAME(0).mintMAIN)
            cmd.Parameters.AddWithValue("s", mudtSNAME(0).mlngSUB)
            Using rd = cmd.ExecuteReader()
                If Not rd.Read() Then Return False
                mudtSNAME(0).mstrNAME = rd.GetString(0)
                mudtSNAME(0).mdecVALUE1 = rd.GetDecimal(1)
            End Using
        End Using
        Return True
    End Function
End Class

''' <summary>The common master search form; this program only hands it the connection.</summary>
Public Class FrmMs_Get
    Inherits Form
    Public mcnnMate As NpgsqlConnection
End Class
