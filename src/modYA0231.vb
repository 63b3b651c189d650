''' <summary>
''' The program's globals: settings copies, screen-definition arrays, report and aggregation state,
''' and the shared common objects, all created here. Sub Main starts the host form.
''' </summary>
Module modYA0231

    Public Const gstrPGMID As String = "YA0231"
    Public gstrVER As String = ""
    Public gHeaderTitle As String = ""
    Public gstrAPL_PATH As String = ""
    Public gstrPrinterNm As String = ""

    '設定ファイル（Xml初期設定）の写し
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String = ""
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String = ""
    Public glngIni担当者 As Long
    Public gintInt複数起動 As Integer
    Public gstrIniオラクル As String = ""
    Public gstrIniCSV_READ_PATH As String = ""
    Public gstrIniCSV_READ_PATHLast As String = ""
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String = ""
    Public gstrIniCSV_WRITE_PATHLast As String = ""
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String = ""
    Public gstrIniPDF_PATH As String = ""
    Public gstrIniLOG_PATH As String = ""
    Public gstrIniLOG As String = ""
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String = ""
    Public gintIni週開始曜日 As Integer
    Public gintIni下代表示 As Integer
    Public gintIniTotalPage As Integer

    '画面定義
    Public gudt項目Data(23) As 項目Data
    Public gudtチェックボックス項目Data(2) As チェックボックス項目Data
    Public gudtラジオボックス項目Data(3) As チェックボックス項目Data
    Public gudt帳票ヘッダー項目Data(4) As 帳票ヘッダー項目Data
    Public gudtCommandData(5) As CommandData

    ''' <summary>One of the six month slots: its heading and its first and last day (yyyyMMdd).</summary>
    Public Structure FromToData
        Public strName As String
        Public intFrom As Integer
        Public intTo As Integer
    End Structure

    ''' <summary>The keys and figures of one aggregated row on its way into gdtbMain.</summary>
    Public Structure ItemData
        Public intTenpo As Integer
        Public intSUB As Long
        Public intBUMON As Long
        Public decKosu As Decimal
        Public decDkei As Decimal
    End Structure

    Public gFromToData(6) As FromToData
    Public gItemData As ItemData
    Public gdtbMain As New DataTable

    Public gintRbn1_Type, gintRbn2_Type, gintRbn3_Type As Integer
    Public gblnChk1_Flag1, gblnChk1_Flag2, gblnChk1_Flag3, gblnChk1_Flag4, gblnChk1_Flag5, gblnChk1_Flag6, gblnChk1_Flag7, gblnChk1_Flag8 As Boolean
    Public gblnChk2_Flag1, gblnChk2_Flag2, gblnChk2_Flag3, gblnChk2_Flag4, gblnChk2_Flag5, gblnChk2_Flag6, gblnChk2_Flag7, gblnChk2_Flag8 As Boolean
    Public gblnItemTenpo As Boolean
    Public gblnAllTenpo As Boolean
    ''' <summary>1 表示, 2 即印字, 3 PDF.</summary>
    Public gintPrintType As Integer
    Public gintZaiko_Min, gintZaiko_Max As Integer
    Public gintNowWeek_S, gintNowWeek_E As Integer
    Public gblnNowWeek As Boolean
    Public gint処理タイプ As Integer
    Public gintSyohnTenpoLock As Integer
    Public gint期首 As Integer
    Public gint締日 As Integer
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer

    'ファンクションキーの色
    Public gcolB表示 As Color = Color.LightSkyBlue
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightGreen
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.PaleTurquoise
    Public gcolFＣＳＶ As Color = Color.Black

    ''' <summary>The connection the host form opens, or shares when it is already open.</summary>
    Public mcnnMate As New Npgsql.NpgsqlConnection

    Public gobjCommDB As New clsCommDB
    Public gobjTenpo As New clsTenpo
    Public gobjBunri As New clsBunri
    Public gobjBumon As New clsBumon
    Public gobjTanto As New clsTanto
    Public gobjSystm As New clsSystm
    Public gobjSiire As New clsSiire
    Public gobjMaker As New clsMaker
    Public gobjSyohn As New clsSyohn
    Public gobjSyohn_h As New clsSyohn_h
    Public gobjSNAME As New clsSNAME
    Public gobj日付管理 As New cls日付管理
    Public gFrmMs_Get As New FrmMs_Get
    Public gFrm集計明細 As New Frm集計明細
    Public gFrmプリント範囲 As New Frmプリント範囲

    ''' <summary>
    ''' Mono ignores Close on a disabled form, and the quit that closing the main form posts inside
    ''' the range form's modal loop would end that loop only; so the host runs enabled (the modal
    ''' range form disables it meanwhile) as a dialog, which ends as soon as it closes.
    ''' </summary>
    Public Sub Main()
        Application.EnableVisualStyles()
        My.Forms.mFrmYA0231.Enabled = True
        My.Forms.mFrmYA0231.ShowDialog()
    End Sub

    Public Function fncTenpo_Nm_Get(ByVal intTenpo As Integer) As String
        Return gobjTenpo.fnc名称_get(gintIni会社, intTenpo)
    End Function

    Public Function fncSiire_Nm_Get(ByVal lngSiire As Long) As String
        Return gobjSiire.fnc名称_get(gintIni会社, lngSiire)
    End Function

    Public Function fncMaker_Nm_Get(ByVal lngMaker As Long) As String
        Return gobjMaker.fnc名称_get(gintIni会社, lngMaker)
    End Function

    Public Function fncBumon_Nm_Get(ByVal lngBumon As Long) As String
        Return gobjBumon.fnc名称_get(gintIni会社, lngBumon)
    End Function
End Module
