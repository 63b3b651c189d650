' Drives a six-month order and receipt report. Load opens or reuses the database connection and
' hands it to the shared master objects. It then loads the screen definition XML, writing defaults
' if the file is absent, into the shared item, checkbox, radio and header arrays, and builds the
' keyed table gdtbMain. Shown configures the shared range dialog, wires its events to the handlers
' here and shows it modally. Function keys come back through gFrmプリント範囲_Out, which validates, runs
' twelve aggregation passes, folds the rows into gdtbMain, and then previews, prints or writes PDF
' or CSV. All state is global, so Load must finish before Shown, and the data fetch must come
' before any output.
Option Explicit On
Imports NnsTextBox
Partial Public Class mFrmYA0231


    Private mblnDBOpen As Boolean                               'DB open flg        true=閉じる必要あり
    ''' <summary>
    ''' Relative to the startup folder. subXml_画面定義_Read puts gstrAPL_PATH in front of it, and Shown
    ''' hands the same relative path to the dialog.
    ''' </summary>
    Private mstr画面定義_File As String = "\INI\YA0231_発注残管理表.xml"
    Private mstrXml画面定義_File As String
    ''' <summary>
    ''' One encoding is used for both reading and writing the definition file, so a file written by
    ''' subXML_NoFile reads back unchanged.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Holds the definition lines read from or written to the XML file. subXml_to_項目Data splits
    ''' each member on commas.
    ''' </summary>
    Public mXml画面定義 As XmlData = New XmlData '構造体のインスタンスを生成
    ''' <summary>
    ''' XmlSerializer maps each public field of XmlData to an XML element of the same name. Renaming
    ''' a field therefore changes the file format, and an existing file no longer supplies that
    ''' member.
    ''' </summary>
    Private serializer As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(XmlData))
    ''' <summary>
    ''' Row count of gdtbMain after a fetch. Zero makes Fncデータ取得実行 report that there is no data.
    ''' </summary>
    Private mdecRec_Cnt As Decimal = 0
    Private mdecRec_Cnt_M As Decimal = 0
    Private mdecRec_Cnt_T As Decimal = 0

    ''' <summary>
    ''' Each member is one comma-separated definition line. Field 0 is a placeholder that no
    ''' converter reads. The remaining fields are read purely by position, so their order inside a
    ''' string decides what each value means.
    ''' </summary>
    Public Structure XmlData

        Public Xml名称 As String
        Public Xmlタイトル As String
        Public Xml店舗 As String
        Public Xml年月 As String
        Public Xml日付 As String
        Public Xml大分類 As String
        Public Xml分類 As String
        Public Xml部門 As String
        Public Xml仕入先 As String
        Public Xmlメーカー As String
        Public Xml商品 As String
        Public Xml得意先 As String
        Public Xml担当者 As String
        Public Xmlクラス As String
        Public Xml委託 As String
        Public Xmlレポート As String
        Public Xmlレジ As String
        Public Xml品番 As String
        Public Xmlカラー As String
        Public Xmlサイズ As String
        Public Xml季節 As String
        Public Xml年月日 As String
        Public Xml年月日２ As String
        Public Xml年月日３ As String
        Public Xml年月日４ As String
        Public Xmlチェック1 As String
        Public Xmlチェック2 As String
        Public Xmlラジオ1 As String
        Public Xmlラジオ2 As String
        Public Xmlラジオ3 As String
        Public Xml帳票ヘッダーA As String
        Public Xml帳票ヘッダーB As String
        Public Xml帳票ヘッダーC As String
        Public Xml帳票ヘッダーD As String
        ''' <summary>
        ''' An empty value means no printer override. Shown puts only a non-blank value into header
        ''' slot 11, and subXml_to_項目Data copies the value to gstrPrinterNm.
        ''' </summary>
        Public Xmlプリンター As String
    End Structure

    Private mTxtBox As NnsTextBox.NnsTextBox '共通デリゲートイベントのフィールド

    Private mintTag As Integer
    Private mstrCommand As String
    ''' <summary>
    ''' Index of the last control reported by the Got event. A repeat of the same index is ignored.
    ''' </summary>
    Private mintBakGot_e As Integer

    Private mblnBumonFree_Get As Boolean = False '部門自由選択フラグ
    Private mblnMakerFree_Get As Boolean = False 'メーカー自由選択フラグ
    ''' <summary>
    ''' Becomes True once the season free-selection list has been opened, so Sub季節自由選択 runs only on
    ''' the first focus of field 105.
    ''' </summary>
    Private mblnkisetFree_Get As Boolean = False   '季節自由選択フラグ


    ''' <summary>
    ''' Runs whenever the form closes, including after a failed definition read in Load and after
    ''' Shown's dialog returns. It saves operator settings, ends the common class and drops the
    ''' shared objects.
    ''' </summary>
    Private Sub mFrmYA0231_FormClosed(ByVal sender As Object, _
                                   ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' These values go into the common settings before psb共通終了 runs, so that call sees the
        ' final operator, level and last CSV folder. The operator is padded to five digits, so 42
        ' becomes "00042" and the level is written as a single-digit-style number.
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

        gobjCommDB.psb共通終了() '共通クラス終了処理
        'DBクローズ 
        If mblnDBOpen Then
            ' Only a connection this form opened itself is closed. One found already open in Load
            ' was opened elsewhere and is left open.
            gobjCommDB.mcnnMate.Close()
        End If
        ' After these releases, Shown and gFrmプリント範囲_Lost test gFrmプリント範囲 for Nothing, and Load
        ' tests gobjCommDB, to detect that closing has already happened.
        gobjCommDB = Nothing
        gobjTenpo = Nothing
        gobjBunri = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjSystm = Nothing
        gobjSiire = Nothing
        gobjMaker = Nothing
        gobjSyohn = Nothing
        gobjSyohn_h = Nothing

        gFrmMs_Get = Nothing
        gFrm集計明細 = Nothing
        gFrmプリント範囲 = Nothing

        gobjSNAME = Nothing

    End Sub

    ''' <summary>
    ''' Prepares everything the dialog needs before Shown runs. In order: common class start, one
    ''' connection shared by every master object, settings copied into globals, the product store
    ''' lock, the screen definitions, the system master dates and the empty result table.
    ''' </summary>
    Private Sub mFrmYA0231_Load(ByVal sender As Object, _
                             ByVal e As System.EventArgs) Handles MyBase.Load

        ' ProductVersion becomes the version text that Shown puts into header slot 2.
        gstrVER = "Ver " & Me.ProductVersion
        gstrAPL_PATH = Application.StartupPath

        ' Set before pfc共通開始 so that the common class has the startup path when it starts.
        gobjCommDB.mstrPATH = gstrAPL_PATH
        '共通クラス開始
        If gobjCommDB.pfc共通開始(Nothing) = False Then  '共通クラス開始処理
            '共通クラス開始でエラーが発生した場合
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If

        'インスタンスが生成されていない状態
        If mcnnMate.State = ConnectionState.Closed Then
            ' When the connection is closed, a new one is opened through the common class, and
            ' mblnDBOpen records that FormClosed must close it. Failure calls End, which stops the
            ' process at once without running this form's closing handler.
            If gobjCommDB.pfcDBOpen() = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            End If
            ' mcnnMate is not declared in this class. Copying the new connection back into it
            ' means the next test of its State sees it open.
            mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True 'DBを開いた
        Else
            ' An already open mcnnMate is adopted instead of opening another, and mblnDBOpen stays
            ' False so FormClosed leaves it alone.
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False  'DBが開えてる
        End If

        ' Every master object and helper form gets the same connection, so all of their queries
        ' run on the one opened or adopted above.
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        gobjBunri.mcnnMate = gobjCommDB.mcnnMate
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate
        gobjSiire.mcnnMate = gobjCommDB.mcnnMate
        gobjMaker.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn_h.mcnnMate = gobjCommDB.mcnnMate

        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate

        gFrm集計明細.gcnnMate = gobjCommDB.mcnnMate

        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate
        gobjSNAME.mcnnMate = gobjCommDB.mcnnMate

        ' The common object is handed to the master objects, the range dialog and the other-names
        ' object. This happens only after pfc共通開始 has succeeded.
        gobjTenpo.mobjcommDB = gobjCommDB
        gobjBunri.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjTanto.mobjcommDB = gobjCommDB
        gobjSiire.mobjcommDB = gobjCommDB
        gobjMaker.mobjcommDB = gobjCommDB
        gobjSyohn.mobjcommDB = gobjCommDB
        gobjSyohn_h.mobjcommDB = gobjCommDB

        gFrmプリント範囲.gobjCommDB = gobjCommDB
        gobjSNAME.mobjcommDB = gobjCommDB

        ' pfcGetSysdate fills mintSYSDATE and mintSYSDATE_Time, used here as the start stamp. Both
        ' values are overwritten from the local clock near the end of Load.
        gobjCommDB.pfcGetSysdate()
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time


        ' Copies the common settings into globals, which the rest of this class reads. FormClosed
        ' writes back only the operator, the level and the last CSV write folder.
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintInt複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG

        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode
        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック

        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日
        gintIni下代表示 = gobjCommDB.Xml初期設定.Xml下代表示
        gintIniTotalPage = gobjCommDB.Xml初期設定.XmlTotalPage

        '商品マスターの店舗ロックを取得
        Dim p_ToyaTenpoLock As Integer
        ' Stays 0 when the lookup below fails, so the product master then gets a store lock of 0.
        p_ToyaTenpoLock = 0

        ' Looks up the other-names entry with main 999 and sub 40 for the configured company. When
        ' found, its VALUE1 becomes the store lock given to the product master object.
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 40

            If .fncその他名_get() = True Then
                p_ToyaTenpoLock = .mudtSNAME(0).mdecVALUE1
            End If
        End With
        gintSyohnTenpoLock = p_ToyaTenpoLock
        ' The global and the product object receive the same lock value.
        gobjSyohn.mintSyohnTenpoLock = gintSyohnTenpoLock

        ' The raw command line is kept for subXml_to_項目Data, which splits it on commas into the
        ' command slots.
        mstrCommand = Command()

        ' The definition read must come before subMainDataTable_Set and Shown, because both depend
        ' on the arrays it fills.
        Call subXml_画面定義_Read()
        ' A definition file that cannot be read closes this form inside the call above, and
        ' FormClosed has then released the shared objects.
        If gobjCommDB Is Nothing Then Exit Sub

        'システムマスター取得
        gobjSystm.subシステム_Clear_All()
        ' The system master for the configured company supplies the fiscal start and the closing
        ' day. The date manager uses both in subDate_SET.
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        gobjSystm.fncシステム_get()

        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME

        ' The date manager receives week start, fiscal start and closing day here. subDate_SET
        ' sets them again before each use.
        gobj日付管理.mint週開始 = gintIni週開始曜日
        gobj日付管理.mint期首 = gint期首
        gobj日付管理.mint締日 = gint締日

        ' Overwrites the database start stamp with the local clock. Format returns text in
        ' yyyyMMdd and HHmmss form, which VB converts to integers on assignment.
        gintSTART_Date = Format(Now, "yyyyMMdd")
        gintSTART_Time = Format(Now, "HHmmss")

        ' Builds the columns and primary key of gdtbMain once. Each later fetch only clears the
        ' rows.
        Call subMainDataTable_Set() '得た値をデータテーブルにセット

    End Sub
    ''' <summary>
    ''' Runs after Load. It configures the shared range dialog, shows it modally and closes this
    ''' form when the dialog returns, so the whole working session happens inside this handler.
    ''' </summary>
    Private Sub FrmYA0231_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        'Loadで閉じた場合
        If gFrmプリント範囲 Is Nothing Then
            ' Reached when Load closed the form after a failed definition read, by which time
            ' FormClosed has already released the dialog.
            Exit Sub
        End If
        With gFrmプリント範囲
            '各MDIコントロールモジュールに定義されているイベント呼出変数
            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
            AddHandler .Frmプリント範囲_Disp_New_Go, AddressOf gFrmプリント範囲_Disp_New_Go

            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            AddHandler .Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
            AddHandler .Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost
            AddHandler .Frmプリント範囲_Got, AddressOf gFrmプリント範囲_Got
            AddHandler .Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg
            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
            AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg
            AddHandler .Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg
            AddHandler .Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg


            ' The dialog gets the same relative definition path as this form.
            .mstr画面定義_File = mstr画面定義_File

            ' Arrays are reference types, so after each assignment the dialog and this form share
            ' one array, and a change made through either name is seen by both. gFrmプリント範囲_Rbn1Chg
            ' relies on this when it writes gudt項目Data(7) and (8).
            ReDim .gudtCommandData(gudtCommandData.Length)
            .gudtCommandData = gudtCommandData '共通項目をセット

            ReDim .gudtチェックボックス項目Data(gudtチェックボックス項目Data.Length)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data '共通項目をセット

            ReDim .gudtラジオボックス項目Data(gudtラジオボックス項目Data.Length)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data '共通項目をセット

            ReDim .gudt項目Data(gudt項目Data.Length)
            .gudt項目Data = gudt項目Data '共通項目をセット
            ' The title is Memo1 of item 0, which is field 17 of the title definition line, with
            ' trailing blanks trimmed. The caption and the output file names also remove every
            ' full-width and half-width space, so "A B" becomes "AB".
            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd
            .Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")

            ' Header slots 0 to 8 carry the title, configured name, version and the store,
            ' terminal and operator labels and numbers. "####0" prints 7 as "7". Slot 8 is
            ' rewritten further down with "00000".
            .CntHP.mcntHP_Init()
            .CntHP.mcntHP_NAME(0) = gHeaderTitle  '帳票名称
            .CntHP.mcntHP_NAME(1) = gstrIni名称
            .CntHP.mcntHP_NAME(2) = gstrVER
            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")
            If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If
            .CntHP.mcntHP_Disp()

            ' Function-key panel setup. mcntFPintF_FUNC holds each key's initial enabled state,
            ' next to its label, caption and colours. Slots 13 and 17 reuse the labels F1 and F5
            ' with a trailing space.
            .CntFP.mcntFP_Init()
            .CntFP.mcntFPintF_FUNC(0) = True
            .CntFP.mcntFPintF_FUNC(1) = True    '終了true false 
            .CntFP.mcntFPstrL_NAME(1) = "F1"
            .CntFP.mcntFPstrB_NAME(1) = "終了"
            .CntFP.mcntFPcolBColor(1) = Color.LightCoral
            .CntFP.mcntFPcolFColor(1) = Color.Black

            .CntFP.mcntFPintF_FUNC(3) = False   '中止 true false
            .CntFP.mcntFPstrL_NAME(3) = "F3"
            .CntFP.mcntFPstrB_NAME(3) = "中止"
            .CntFP.mcntFPcolBColor(3) = Color.LightPink
            .CntFP.mcntFPcolFColor(3) = Color.Red

            .CntFP.mcntFPintF_FUNC(5) = True  '集計明細実行 true false 
            .CntFP.mcntFPstrL_NAME(5) = "F5"
            .CntFP.mcntFPstrB_NAME(5) = "表示"
            .CntFP.mcntFPcolBColor(5) = gcolB表示
            .CntFP.mcntFPcolFColor(5) = gcolF表示

            .CntFP.mcntFPintF_FUNC(6) = True  '全訂正 true false 
            .CntFP.mcntFPstrL_NAME(6) = "F6"
            .CntFP.mcntFPstrB_NAME(6) = "即印字"
            .CntFP.mcntFPcolBColor(6) = gcolB即印字
            .CntFP.mcntFPcolFColor(6) = gcolF即印字

            .CntFP.mcntFPintF_FUNC(7) = True  'PDF出力  true false 
            .CntFP.mcntFPstrL_NAME(7) = "F7"
            .CntFP.mcntFPstrB_NAME(7) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(7) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(7) = gcolFＰＤＦ

            .CntFP.mcntFPintF_FUNC(8) = True  'ＣＳＶ出力
            .CntFP.mcntFPstrL_NAME(8) = "F8"
            .CntFP.mcntFPstrB_NAME(8) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(8) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(8) = gcolFＣＳＶ

            .CntFP.mcntFPintF_FUNC(9) = False  '再分析
            .CntFP.mcntFPstrL_NAME(9) = "F9"
            .CntFP.mcntFPstrB_NAME(9) = "再分析"
            .CntFP.mcntFPcolBColor(9) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(9) = gcolFＣＳＶ

            .CntFP.mcntFPintF_FUNC(12) = False  '実行 true false 
            .CntFP.mcntFPstrL_NAME(12) = "F12"
            .CntFP.mcntFPstrB_NAME(12) = "実行"
            .CntFP.mcntFPcolBColor(12) = Color.White
            .CntFP.mcntFPcolFColor(12) = Color.Black


            .CntFP.mcntFPintF_FUNC(13) = False   '担当者 true false
            .CntFP.mcntFPstrL_NAME(13) = "F1 "
            .CntFP.mcntFPstrB_NAME(13) = "担当者"
            .CntFP.mcntFPcolBColor(13) = Color.LightGray
            .CntFP.mcntFPcolFColor(13) = Color.Black

            .CntFP.mcntFPintF_FUNC(17) = False   '設定（保存） true false
            .CntFP.mcntFPstrL_NAME(17) = "F5 "
            .CntFP.mcntFPstrB_NAME(17) = "設定"
            .CntFP.mcntFPcolBColor(17) = Color.LightGray
            .CntFP.mcntFPcolFColor(17) = Color.Black

            ' Copies the initial enabled states of keys 1 to 24 into Fkey before the explicit
            ' overrides below.
            For i As Integer = 1 To 24
                .Fkey(i) = .CntFP.mcntFPintF_FUNC(i)
            Next

            ' cntsubFP_Disp(1) redraws the panel. mblnChk_Cancel starts False, so the first
            ' lost-focus event is handled normally.
            .CntFP.cntsubFP_Disp(1)
            .mblnChk_Cancel = False

            ' Replaces the "####0" operator text set above with a zero-padded one, so 42 shows as
            ' "00042".
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()

            ' These overrides win over the initial FUNC states. F3, F13 and F17 end up enabled
            ' although they started False, and F12 ends up disabled. subFkey_Function applies the
            ' final set.
            .Fkey(1) = True
            .Fkey(3) = True
            .Fkey(5) = True
            .Fkey(6) = True
            .Fkey(7) = True
            .Fkey(8) = True
            .Fkey(12) = False
            .Fkey(13) = True
            .Fkey(17) = True
            .subFkey_Function()

            ' Reads the processing type from command slot 1 before the dialog opens.
            subCommand_処理()

            'チェックボックス項目の初期値を表示

            .gudtチェックボックス項目Data(1).mblnchkNm1_Chk = True
            ' Sets the initial ticks: boxes 1 and 2 of check group 1, and the first option of
            ' radio groups 1 and 2. With the default definitions this produces both per-store rows
            ' and store-total rows, with supplier as the grouping axis. Because the arrays are
            ' shared, the global copies change as well.
            .gudtチェックボックス項目Data(1).mblnchkNm2_Chk = True

            .gudtラジオボックス項目Data(1).mblnchkNm1_Chk = True
            .gudtラジオボックス項目Data(2).mblnchkNm1_Chk = True

            ' ShowDialog blocks until the dialog closes, and all work happens in the event
            ' handlers meanwhile. Closing this form afterwards runs the cleanup in FormClosed.
            .ShowDialog()

            Me.Close()
        End With

    End Sub
    ''' <summary>
    ''' Command slot 1 selects gint処理タイプ. A blank slot gives 0; otherwise Val takes the leading
    ''' number, so "3" gives 3 and "x" gives 0.
    ''' </summary>
    Private Sub subCommand_処理()

        '処理コマンドは店別マスター、種別マスター、稼動マスターを変更後に集計処理を行う
        If gudtCommandData(1).mstrConnand = "" Then
            gint処理タイプ = 0
        Else
            gint処理タイプ = Val(gudtCommandData(1).mstrConnand)
        End If
    End Sub
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。  

    End Sub
    ''' <summary>
    ''' Fills mXml画面定義 from the definition file under the startup folder, or writes the built-in
    ''' defaults there when the file is absent. It then converts the definitions into the shared
    ''' arrays.
    ''' </summary>
    Private Sub subXml_画面定義_Read()
        'Xml「計算式定義」 プロパティへファイルから読込
        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File

        ' A missing file is not an error: subXML_NoFile creates it from the defaults, so the next
        ' start reads that file and edits to it take effect without rebuilding.
        If System.IO.File.Exists(mstrXml画面定義_File) = True Then
            Dim sr As New System.IO.StreamReader(mstrXml画面定義_File, Shift_JIS)
            Try
                ' The conversion runs inside the same Try as Deserialize. A malformed file, or a
                ' definition string with too few fields for its converter, therefore lands in the
                ' Catch.
                mXml画面定義 = CType(serializer.Deserialize(sr), XmlData)
                'XMLファイルをクローズ
                sr.Close()

                Call subXml_to_項目Data()

            Catch ex As System.Exception
                With gobjCommDB
                    ' On failure, message 90 is shown, the reader is closed, and Close ends this
                    ' form while Load is still running. Load then finds gobjCommDB released and
                    ' stops.
                    If .FncGET_MSG(90, 90) Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                'XMLファイルをクローズ
                sr.Close()
                Close()
            End Try
        Else
            Call subXML_NoFile()
            Call subXml_to_項目Data()
        End If
    End Sub
    ''' <summary>
    ''' Defines every screen item, check group, radio group and report header in code, then saves
    ''' them as the definition file. Each item line follows the column names in Xml名称: placeholder,
    ''' name, flag, key, X, Y, index, tab stop, home, order, note flag, note text, To-field flag,
    ''' initial From and To, maximum bytes, copy flag and two memos.
    ''' </summary>
    Private Sub subXML_NoFile()

        ' This line only names the item columns for readers of the saved file. subXml_to_項目Data
        ' never converts it.
        mXml画面定義.Xml名称 = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
        mXml画面定義.Xmlタイトル = "Dummy,           ,0001,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,発注残管理表(ｱｲﾃﾑ)                                        ,                  ,"
        mXml画面定義.Xml店舗 = "Dummy,店舗コード*:   ,0001,003,0220,0110,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        mXml画面定義.Xml年月 = "Dummy,基準年月*:     ,0000,000,0220,0160,0000,0000,0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"
        mXml画面定義.Xml日付 = "Dummy,基準日付*:     ,0001,001,0220,0160,0002,0001,0900,00000,0002,日付                  ,000000000,0000000000000,0000088888888,0000000010,00000000,基準日付を設定してください。                                   ,                  ,"
        mXml画面定義.Xml大分類 = "Dummy,大分類*:     ,0000,004,0220,0215,0000,0000,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml分類 = "Dummy,分類*:         ,0000,005,0220,0200,0000,0000,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml部門 = "Dummy,アイテム*:  　 ,0001,006,0220,0310,0005,0001,0005,00001,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,アイテムを設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml仕入先 = "Dummy,仕入先*:     ,0001,007,0220,0260,0003,0001,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        mXml画面定義.Xmlメーカー = "Dummy,ブランド*: ,0001,008,0220,0260,0004,0001,0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,ブランドを設定してください。　０－９９９９９９９９９       ,                  ,"
        mXml画面定義.Xml商品 = "Dummy,商品*:         ,0000,010,0220,0260,0000,0000,0101,00001,0000,商品　　              ,000000001,0000000000000,9999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        mXml画面定義.Xml得意先 = "Dummy,得意先*:     ,0000,012,0220,0554,0000,0000,0022,00001,0000,得意先　              ,000000001,0000000000000,0000000999999,0000000005,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml担当者 = "Dummy,担当者*:   　,0000,011,0220,0234,0000,0000,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xmlクラス = "Dummy,クラス*:   　,0000,009,0220,0498,0000,0000,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml委託 = "Dummy,ランク設定 :   ,0000,019,0220,0480,0000,0000,0999,00001,0001,　　                  ,000000001,0000000000070,0000000000090,0000000002,00000000,ＡＢランクの累積構成比を設定してください。　             　　　,                  ,"
        mXml画面定義.Xmlレポート = "Dummy,対象在庫 : ,0000,015,0220,0400,0000,0000,0999,00001,0000,対象在庫　　          ,000000001,         -100,0000000099999,0000000005,00000000,対象在庫数を設定してください。　０－９９９９  　　       ,                  ,"
        mXml画面定義.Xmlレジ = "Dummy,レジ番号 :     ,0000,020,0220,0430,0000,0000,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"
        ' 品番 uses text initial values. sub各項目定義変換処理 keeps them as strings for index 16 instead of
        ' converting them to numbers.
        mXml画面定義.Xml品番 = "Dummy,品番*: 　　　　,0000,021,0220,0436,0000,0000,0030,00001,0000,品番番号　            ,000000001,           ,zzzzzzzzzzzzzzz,0000000015,00000001,品番を設定してください。　　　　　　　　　　　　     　　  ,                  ,"
        mXml画面定義.Xmlカラー = "Dummy,カラー*: 　　,0000,021,0220,0436,0000,0000,1308,00001,0000,カラー　　            ,000000001,0000000000000,0000000000999,0000000003,00000001,カラー番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xmlサイズ = "Dummy,サイズ*: 　　,0000,021,0220,0486,0000,0000,1306,00001,0000,サイズ                ,000000001,0000000000000,0000000000099,0000000003,00000001,サイズ番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xml季節 = "Dummy,シーズン*: 　　,0000,021,0220,0160,0000,0000,1303,00001,0000,シーズン              ,000000001,0000000000000,0000000000009,0000000001,00000001,シーズン番号を設定してください。　　　　　　　　　　　　   ,                  ,"
        mXml画面定義.Xml年月日 = "Dummy,  仕入期間*: ,0000,001,0220,0215,0000,0000,0900,00001,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,仕入対象期間を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日２ = "Dummy,売上期間*: ,0000,001,0220,0265,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,売上対象期間を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日３ = "Dummy,年月日３*: ,0000,001,0220,0486,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日４ = "Dummy,年月日４*: ,0000,001,0220,0536,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        ' Check and radio lines hold: placeholder, group flag, group caption, X, Y, width and
        ' height, then eight blocks of flag, X, Y and caption, one per box. With these captions,
        ' box 1 of check group 1 requests per-store rows and box 2 store-total rows.
        mXml画面定義.Xmlチェック1 = "Dummy,1,プリント店舗,220,500,590,062,1,152,024,個別店舗,1,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6            ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlチェック2 = "Dummy,0,０を印字する,220,500,590,050,1,152,024,数量０を印字する,0,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlラジオ1 = "　Dummy,1,集計対象　　,220,210,590,050,1,152,015,仕入先  ,1,388,015,ブランド,0,040,080,仕入数  ,0,040,105,仕入額  ,0,040,130,在庫数　,0,040,155,在庫額　        ,0,040,180,粗利益率,0,040,205,粗利益額,"
        mXml画面定義.Xmlラジオ2 = "　Dummy,0,期間指定    ,010,100,200,300,1,040,040,日 次   ,1,040,080,週      ,1,040,120,月　次  ,1,040,160,４半期  ,1,040,200,年　次  ,1,040,240,期間指定        ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlラジオ3 = "　Dummy,0,横軸項目    ,820,360,180,250,1,040,030,売上数  ,1,040,055,売上額  ,1,040,080,仕入数  ,1,040,105,仕入額  ,1,040,130,在庫数　,1,040,155,在庫額　        ,1,040,180,粗利益率,1,040,205,粗利益額,"

        ' Header lines hold up to 30 captions after the placeholder. fncCSV_Write_Title reads
        ' lines A and B by position, so moving a caption here moves a CSV column title.
        mXml画面定義.Xml帳票ヘッダーA = "Dummy,アイテム,,期間発注計,期間入荷計,期間注文残,発注足数,発注金額,入荷足数,入荷金額,残足数,残金額,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = "Dummy,店舗,店舗名称,仕入先,ブランド,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーC = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xmlプリンター = ""

        ' False overwrites any existing file, and the writer uses the same Shift_JIS encoding as
        ' the reader.
        Dim sw As New System.IO.StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        serializer.Serialize(sw, mXml画面定義)
        'XMLファイルをクローズ
        sw.Close()
    End Sub
    ''' <summary>
    ''' Converts every definition string into the shared arrays: items into gudt項目Data 0 to 23,
    ''' check groups 1 and 2, radio groups 1 to 3 and report headers 1 to 4, then the printer name
    ''' and the command line. Other methods address items by these numbers, so 7 must stay the
    ''' supplier line and 8 the maker line.
    ''' </summary>
    Private Sub subXml_to_項目Data()

        Dim strData() As String
        gudt項目Data(0).mintHome = 14

        ' VB Split keeps empty entries, so blank fields and a trailing comma never shift the
        ' positions of the fields after them.
        strData = Split(mXml画面定義.Xmlタイトル, ",")                  '共通変数
        Call sub各項目定義変換処理(strData, 0)

        strData = Split(mXml画面定義.Xml店舗, ",")                  '共通変数
        Call sub各項目定義変換処理(strData, 1)

        strData = Split(mXml画面定義.Xml年月, ",")                  '共通変数
        Call sub各項目定義変換処理(strData, 2)

        strData = Split(mXml画面定義.Xml日付, ",")                  '共通変数
        Call sub各項目定義変換処理(strData, 3)

        strData = Split(mXml画面定義.Xml大分類, ",")                  '共通変数
        Call sub各項目定義変換処理(strData, 4)

        strData = Split(mXml画面定義.Xml分類, ",")                  '共通変数
        Call sub各項目定義変換処理(strData, 5)

        strData = Split(mXml画面定義.Xml部門, ",")                  '共通変数
        Call sub各項目定義変換処理(strData, 6)

        strData = Split(mXml画面定義.Xml仕入先, ",")                  '共通変数
        Call sub各項目定義変換処理(strData, 7)

        strData = Split(mXml画面定義.Xmlメーカー, ",")                  '共通変数
        Call sub各項目定義変換処理(strData, 8)

        strData = Split(mXml画面定義.Xml商品, ",")                  '共通変数
        Call sub各項目定義変換処理(strData, 9)

        strData = Split(mXml画面定義.Xml得意先, ",")                  '共通変数
        Call sub各項目定義変換処理(strData, 10)

        strData = Split(mXml画面定義.Xml担当者, ",")                  '共通変数
        Call sub各項目定義変換処理(strData, 11)

        strData = Split(mXml画面定義.Xmlクラス, ",")                  '共通変数
        Call sub各項目定義変換処理(strData, 12)

        strData = Split(mXml画面定義.Xml委託, ",")                  '共通変数
        Call sub各項目定義変換処理(strData, 13)

        strData = Split(mXml画面定義.Xmlレポート, ",")                  '共通変数
        Call sub各項目定義変換処理(strData, 14)

        strData = Split(mXml画面定義.Xmlレジ, ",")                  '共通変数
        Call sub各項目定義変換処理(strData, 15)

        strData = Split(mXml画面定義.Xml品番, ",")                  '共通変数
        Call sub各項目定義変換処理(strData, 16)

        strData = Split(mXml画面定義.Xmlカラー, ",")                  '共通変数
        Call sub各項目定義変換処理(strData, 17)

        strData = Split(mXml画面定義.Xmlサイズ, ",")                  '共通変数
        Call sub各項目定義変換処理(strData, 18)

        strData = Split(mXml画面定義.Xml季節, ",")                  '共通変数
        Call sub各項目定義変換処理(strData, 19)


        strData = Split(mXml画面定義.Xml年月日, ",")                  '共通変数
        Call sub各項目定義変換処理(strData, 20)

        strData = Split(mXml画面定義.Xml年月日２, ",")                  '共通変数
        Call sub各項目定義変換処理(strData, 21)

        strData = Split(mXml画面定義.Xml年月日３, ",")                  '共通変数
        Call sub各項目定義変換処理(strData, 22)

        strData = Split(mXml画面定義.Xml年月日４, ",")                  '共通変数
        Call sub各項目定義変換処理(strData, 23)

        strData = Split(mXml画面定義.Xmlチェック1, ",")                  '共通変数
        Call subチェックボックス定義変換処理(strData, 1)

        strData = Split(mXml画面定義.Xmlチェック2, ",")                  '共通変数
        Call subチェックボックス定義変換処理(strData, 2)

        strData = Split(mXml画面定義.Xmlラジオ1, ",")                  '共通変数
        Call subラジオボックス定義変換処理(strData, 1)

        strData = Split(mXml画面定義.Xmlラジオ2, ",")                  '共通変数
        Call subラジオボックス定義変換処理(strData, 2)

        strData = Split(mXml画面定義.Xmlラジオ3, ",")                  '共通変数
        Call subラジオボックス定義変換処理(strData, 3)

        strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")                  '共通変数
        Call sub帳票ヘッダー項目定義変換処理(strData, 1)

        strData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")                  '共通変数
        Call sub帳票ヘッダー項目定義変換処理(strData, 2)

        strData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")                  '共通変数
        Call sub帳票ヘッダー項目定義変換処理(strData, 3)

        strData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")                  '共通変数
        Call sub帳票ヘッダー項目定義変換処理(strData, 4)

        ' The printer override goes straight to gstrPrinterNm, and a blank value means none.
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        ' An empty command line splits into one empty element. That element lands in slot 1 and
        ' makes subCommand_処理 choose type 0.
        strData = Split(mstrCommand, ",")                  'コマンドライン変数
        Call subＣｏｍｍａｎｄ項目定義変換処理(strData)

    End Sub
    ''' <summary>
    ''' Copies one check group by fixed position: 1 is the flag, 2 the caption, 3 to 6 the location
    ''' and size. Box n then uses fields 7+4(n-1) to 10+4(n-1) for flag, X, Y and trimmed caption,
    ''' so box 2's caption is field 14. The string needs at least 39 fields, or an index error is
    ''' raised.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        Dim lngIndex As Integer
        lngIndex = intI

        ' Text is placed into Integer and Boolean members by VB implicit conversion. "1" and "0"
        ' become True and False, and a non-numeric value raises a conversion error.
        gudtチェックボックス項目Data(lngIndex).mintFlag = strData(1)
        gudtチェックボックス項目Data(lngIndex).mstrGbxNm = strData(2)
        gudtチェックボックス項目Data(lngIndex).mintLocationX = strData(3)
        gudtチェックボックス項目Data(lngIndex).mintLocationY = strData(4)
        gudtチェックボックス項目Data(lngIndex).mintSizeWidth = strData(5)
        gudtチェックボックス項目Data(lngIndex).mintSizeHeight = strData(6)


        gudtチェックボックス項目Data(lngIndex).mblnchkNm1Flag = strData(7)
        gudtチェックボックス項目Data(lngIndex).mintchkNm1_X = strData(8)
        gudtチェックボックス項目Data(lngIndex).mintchkNm1_Y = strData(9)
        gudtチェックボックス項目Data(lngIndex).mstrchkNm1 = strData(10).Trim

        gudtチェックボックス項目Data(lngIndex).mblnchkNm2Flag = strData(11)
        gudtチェックボックス項目Data(lngIndex).mintchkNm2_X = strData(12)
        gudtチェックボックス項目Data(lngIndex).mintchkNm2_Y = strData(13)
        gudtチェックボックス項目Data(lngIndex).mstrchkNm2 = strData(14).Trim

        gudtチェックボックス項目Data(lngIndex).mblnchkNm3Flag = strData(15)
        gudtチェックボックス項目Data(lngIndex).mintchkNm3_X = strData(16)
        gudtチェックボックス項目Data(lngIndex).mintchkNm3_Y = strData(17)
        gudtチェックボックス項目Data(lngIndex).mstrchkNm3 = strData(18).Trim

        gudtチェックボックス項目Data(lngIndex).mblnchkNm4Flag = strData(19)
        gudtチェックボックス項目Data(lngIndex).mintchkNm4_X = strData(20)
        gudtチェックボックス項目Data(lngIndex).mintchkNm4_Y = strData(21)
        gudtチェックボックス項目Data(lngIndex).mstrchkNm4 = strData(22).Trim

        gudtチェックボックス項目Data(lngIndex).mblnchkNm5Flag = strData(23)
        gudtチェックボックス項目Data(lngIndex).mintchkNm5_X = strData(24)
        gudtチェックボックス項目Data(lngIndex).mintchkNm5_Y = strData(25)
        gudtチェックボックス項目Data(lngIndex).mstrchkNm5 = strData(26).Trim

        gudtチェックボックス項目Data(lngIndex).mblnchkNm6Flag = strData(27)
        gudtチェックボックス項目Data(lngIndex).mintchkNm6_X = strData(28)
        gudtチェックボックス項目Data(lngIndex).mintchkNm6_Y = strData(29)
        gudtチェックボックス項目Data(lngIndex).mstrchkNm6 = strData(30).Trim

        gudtチェックボックス項目Data(lngIndex).mblnchkNm7Flag = strData(31)
        gudtチェックボックス項目Data(lngIndex).mintchkNm7_X = strData(32)
        gudtチェックボックス項目Data(lngIndex).mintchkNm7_Y = strData(33)
        gudtチェックボックス項目Data(lngIndex).mstrchkNm7 = strData(34).Trim

        gudtチェックボックス項目Data(lngIndex).mblnchkNm8Flag = strData(35)
        gudtチェックボックス項目Data(lngIndex).mintchkNm8_X = strData(36)
        gudtチェックボックス項目Data(lngIndex).mintchkNm8_Y = strData(37)
        gudtチェックボックス項目Data(lngIndex).mstrchkNm8 = strData(38).Trim

    End Sub
    ''' <summary>
    ''' Uses the same positional layout as the check groups: box n takes fields 7+4(n-1) to
    ''' 10+4(n-1), and at least 39 fields are required.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        Dim lngIndex As Integer
        lngIndex = intI

        gudtラジオボックス項目Data(lngIndex).mintFlag = strData(1)
        gudtラジオボックス項目Data(lngIndex).mstrGbxNm = strData(2)
        gudtラジオボックス項目Data(lngIndex).mintLocationX = strData(3)
        gudtラジオボックス項目Data(lngIndex).mintLocationY = strData(4)
        gudtラジオボックス項目Data(lngIndex).mintSizeWidth = strData(5)
        gudtラジオボックス項目Data(lngIndex).mintSizeHeight = strData(6)

        gudtラジオボックス項目Data(lngIndex).mblnchkNm1Flag = strData(7)
        gudtラジオボックス項目Data(lngIndex).mintchkNm1_X = strData(8)
        gudtラジオボックス項目Data(lngIndex).mintchkNm1_Y = strData(9)
        gudtラジオボックス項目Data(lngIndex).mstrchkNm1 = strData(10).Trim

        gudtラジオボックス項目Data(lngIndex).mblnchkNm2Flag = strData(11)
        gudtラジオボックス項目Data(lngIndex).mintchkNm2_X = strData(12)
        gudtラジオボックス項目Data(lngIndex).mintchkNm2_Y = strData(13)
        gudtラジオボックス項目Data(lngIndex).mstrchkNm2 = strData(14).Trim

        gudtラジオボックス項目Data(lngIndex).mblnchkNm3Flag = strData(15)
        gudtラジオボックス項目Data(lngIndex).mintchkNm3_X = strData(16)
        gudtラジオボックス項目Data(lngIndex).mintchkNm3_Y = strData(17)
        gudtラジオボックス項目Data(lngIndex).mstrchkNm3 = strData(18).Trim

        gudtラジオボックス項目Data(lngIndex).mblnchkNm4Flag = strData(19)
        gudtラジオボックス項目Data(lngIndex).mintchkNm4_X = strData(20)
        gudtラジオボックス項目Data(lngIndex).mintchkNm4_Y = strData(21)
        gudtラジオボックス項目Data(lngIndex).mstrchkNm4 = strData(22).Trim

        gudtラジオボックス項目Data(lngIndex).mblnchkNm5Flag = strData(23)
        gudtラジオボックス項目Data(lngIndex).mintchkNm5_X = strData(24)
        gudtラジオボックス項目Data(lngIndex).mintchkNm5_Y = strData(25)
        gudtラジオボックス項目Data(lngIndex).mstrchkNm5 = strData(26).Trim

        gudtラジオボックス項目Data(lngIndex).mblnchkNm6Flag = strData(27)
        gudtラジオボックス項目Data(lngIndex).mintchkNm6_X = strData(28)
        gudtラジオボックス項目Data(lngIndex).mintchkNm6_Y = strData(29)
        gudtラジオボックス項目Data(lngIndex).mstrchkNm6 = strData(30).Trim

        gudtラジオボックス項目Data(lngIndex).mblnchkNm7Flag = strData(31)
        gudtラジオボックス項目Data(lngIndex).mintchkNm7_X = strData(32)
        gudtラジオボックス項目Data(lngIndex).mintchkNm7_Y = strData(33)
        gudtラジオボックス項目Data(lngIndex).mstrchkNm7 = strData(34).Trim

        gudtラジオボックス項目Data(lngIndex).mblnchkNm8Flag = strData(35)
        gudtラジオボックス項目Data(lngIndex).mintchkNm8_X = strData(36)
        gudtラジオボックス項目Data(lngIndex).mintchkNm8_Y = strData(37)
        gudtラジオボックス項目Data(lngIndex).mstrchkNm8 = strData(38).Trim

    End Sub

    ''' <summary>
    ''' Fills one gudt項目Data entry from fields 1 to 18 of its line, so the line needs at least 19
    ''' fields.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)


        Dim lngIndex As Integer
        lngIndex = intI

        gudt項目Data(lngIndex).mstrName = strData(1)
        gudt項目Data(lngIndex).mintFlag = strData(2)
        gudt項目Data(lngIndex).mintKey = strData(3)
        gudt項目Data(lngIndex).mintPosX = strData(4)
        gudt項目Data(lngIndex).mintPosY = strData(5)
        gudt項目Data(lngIndex).mintIndex = strData(6)
        gudt項目Data(lngIndex).mintTabStop = strData(7)
        gudt項目Data(lngIndex).mintHome = strData(8)
        gudt項目Data(lngIndex).mintOrder = strData(9)
        gudt項目Data(lngIndex).mintNoteFlag = strData(10)
        gudt項目Data(lngIndex).mstrNoteContents = strData(11)

        ' The To-field flag is kept only for items with flag 1; every other flag stores 0.
        ' Wherever sub集計明細_共通項目作成 reads a typed range for such an item, it uses the From value for
        ' both ends.
        If gudt項目Data(lngIndex).mintFlag = 1 Then
            gudt項目Data(lngIndex).mintToTxtFlag = strData(12)
        Else
            gudt項目Data(lngIndex).mintToTxtFlag = 0
        End If

        ' Item 16, 品番, keeps its initial values as text with the To value trimmed. Every other
        ' item converts them to numbers.
        If lngIndex = 16 Then
            gudt項目Data(lngIndex).mstrInitFrom = strData(13)
            gudt項目Data(lngIndex).mstrInitTo = strData(14).Trim
        Else
            gudt項目Data(lngIndex).mlngInitFrom = strData(13)
            gudt項目Data(lngIndex).mlngInitTo = strData(14)
        End If
        gudt項目Data(lngIndex).mintNnsMaxByte = strData(15)
        gudt項目Data(lngIndex).mintCopyFlag = strData(16)
        ' Memo1 of item 0 is the report title used by Shown and by every output file name.
        gudt項目Data(lngIndex).mstrMemo1 = strData(17)
        gudt項目Data(lngIndex).mstrMemo2 = strData(18)
    End Sub
    ''' <summary>
    ''' Copies up to five comma-separated command-line parts into slots 1 to 5 of gudtCommandData.
    ''' Parts beyond the fifth are ignored, and a slot without a part keeps whatever it held before.
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)

        For i As Integer = 0 To strData.GetUpperBound(0)

            Select Case i
                Case 0 : gudtCommandData(1).mstrConnand = strData(0)
                Case 1 : gudtCommandData(2).mstrConnand = strData(1)
                Case 2 : gudtCommandData(3).mstrConnand = strData(2)
                Case 3 : gudtCommandData(4).mstrConnand = strData(3)
                Case 4 : gudtCommandData(5).mstrConnand = strData(4)
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Copies captions 1 to 30 of one header line, so at least 31 fields are required.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)


        Dim lngIndex As Integer
        lngIndex = intI

        gudt帳票ヘッダー項目Data(lngIndex).mstrHeaderNm1 = strData(1)
        gudt帳票ヘッダー項目Data(lngIndex).mstrHeaderNm2 = strData(2)
        gudt帳票ヘッダー項目Data(lngIndex).mstrHeaderNm3 = strData(3)
        gudt帳票ヘッダー項目Data(lngIndex).mstrHeaderNm4 = strData(4)
        gudt帳票ヘッダー項目Data(lngIndex).mstrHeaderNm5 = strData(5)
        gudt帳票ヘッダー項目Data(lngIndex).mstrHeaderNm6 = strData(6)
        gudt帳票ヘッダー項目Data(lngIndex).mstrHeaderNm7 = strData(7)
        gudt帳票ヘッダー項目Data(lngIndex).mstrHeaderNm8 = strData(8)
        gudt帳票ヘッダー項目Data(lngIndex).mstrHeaderNm9 = strData(9)
        gudt帳票ヘッダー項目Data(lngIndex).mstrHeaderNm10 = strData(10)
        gudt帳票ヘッダー項目Data(lngIndex).mstrHeaderNm11 = strData(11)
        gudt帳票ヘッダー項目Data(lngIndex).mstrHeaderNm12 = strData(12)
        gudt帳票ヘッダー項目Data(lngIndex).mstrHeaderNm13 = strData(13)
        gudt帳票ヘッダー項目Data(lngIndex).mstrHeaderNm14 = strData(14)
        gudt帳票ヘッダー項目Data(lngIndex).mstrHeaderNm15 = strData(15)
        gudt帳票ヘッダー項目Data(lngIndex).mstrHeaderNm16 = strData(16)
        gudt帳票ヘッダー項目Data(lngIndex).mstrHeaderNm17 = strData(17)
        gudt帳票ヘッダー項目Data(lngIndex).mstrHeaderNm18 = strData(18)
        gudt帳票ヘッダー項目Data(lngIndex).mstrHeaderNm19 = strData(19)
        gudt帳票ヘッダー項目Data(lngIndex).mstrHeaderNm20 = strData(20)
        gudt帳票ヘッダー項目Data(lngIndex).mstrHeaderNm21 = strData(21)
        gudt帳票ヘッダー項目Data(lngIndex).mstrHeaderNm22 = strData(22)
        gudt帳票ヘッダー項目Data(lngIndex).mstrHeaderNm23 = strData(23)
        gudt帳票ヘッダー項目Data(lngIndex).mstrHeaderNm24 = strData(24)
        gudt帳票ヘッダー項目Data(lngIndex).mstrHeaderNm25 = strData(25)
        gudt帳票ヘッダー項目Data(lngIndex).mstrHeaderNm26 = strData(26)
        gudt帳票ヘッダー項目Data(lngIndex).mstrHeaderNm27 = strData(27)
        gudt帳票ヘッダー項目Data(lngIndex).mstrHeaderNm28 = strData(28)
        gudt帳票ヘッダー項目Data(lngIndex).mstrHeaderNm29 = strData(29)
        gudt帳票ヘッダー項目Data(lngIndex).mstrHeaderNm30 = strData(30)

    End Sub
    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)

    End Sub

    ''' <summary>
    ''' Raised by the dialog when it appears. The title is applied again and focus goes to the store
    ''' From field.
    ''' </summary>
    Public Sub gFrmプリント範囲_ShownGo()
        With gFrmプリント範囲
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_Disp()
            .txt店舗From.Focus()
        End With

    End Sub
    ''' <summary>
    ''' Chooses the first field to focus. When the processing store is 99999 and the store item flag
    ''' is 1, focus goes to the store range. When it is 99999 with any other flag, focus goes to 年月日
    ''' and the free store selection opens. With a fixed processing store, focus goes to 日付, because
    ''' no store is entered.
    ''' </summary>
    Public Sub gFrmプリント範囲_Disp_New_Go()
        With gFrmプリント範囲
            If gintIni処理店舗 = 99999 Then
                If .gudt項目Data(1).mintFlag = 1 Then
                    .txt店舗From.Focus()
                Else
                    .txt年月日From.Focus() : .Sub店舗自由選択()
                End If
            Else
                .txt日付From.Focus()
            End If
        End With

    End Sub

    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)
        With gFrmプリント範囲
            Select Case e
                Case Else
            End Select
        End With
    End Sub
    ''' <summary>
    ''' Called with the index of the control that lost focus.
    ''' </summary>
    Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)
        'Closingから飛んでくる場合があり
        If gFrmプリント範囲 Is Nothing Then
            Exit Sub
        End If
        With gFrmプリント範囲
            ' A set mblnChk_Cancel skips the per-field branch for exactly one event, because the
            ' flag is cleared again whichever way the test went.
            If .mblnChk_Cancel = False Then
                Select Case e
                    Case Else
                End Select
            End If
            .mblnChk_Cancel = False
        End With
    End Sub
    ''' <summary>
    ''' Shows at most one of the supplier and maker groups. Both are first hidden and their item
    ''' flags set to 0, then the group matching the checked option (e is the option number) is shown
    ''' and its flag set back to 1. sub集計明細_共通項目作成 filters only on a group whose flag is nonzero.
    ''' </summary>
    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)
        With gFrmプリント範囲
            '項目表示制御

            'ラジオボックスのフラグ制御で表示・非表示項目 1

            '項目データのフラグ更新

            gudt項目Data(7).mintFlag = 0
            .lbl仕入先.Visible = False
            .txt仕入先From.Visible = False
            .cbo仕入先from.Visible = False
            .lbl仕入先から.Visible = False
            .txt仕入先To.Visible = False
            .cbo仕入先To.Visible = False
            .lbl仕入先NmFrom.Visible = False
            .lbl仕入先NmTo.Visible = False
            .lbl仕入先Note.Visible = False


            gudt項目Data(8).mintFlag = 0
            .lblメーカー.Visible = False
            .txtメーカーFrom.Visible = False
            .cboメーカーFrom.Visible = False
            .lblメーカーから.Visible = False
            .txtメーカーTo.Visible = False
            .cboメーカーTo.Visible = False
            .lblメーカーNmFrom.Visible = False
            .lblメーカーNmTo.Visible = False
            .lblメーカーNote.Visible = False

            Select Case e
                Case 1
                    ' The Checked test means a call for an option that is not checked leaves both
                    ' groups hidden.
                    If .rbn1_1.Checked = True Then
                        gudt項目Data(7).mintFlag = 1
                        .lbl仕入先.Visible = True
                        .txt仕入先From.Visible = True
                        .cbo仕入先from.Visible = True
                        .lbl仕入先から.Visible = True
                        .txt仕入先To.Visible = True
                        .cbo仕入先To.Visible = True
                        .lbl仕入先NmFrom.Visible = True
                        .lbl仕入先NmTo.Visible = True
                        .lbl仕入先Note.Visible = True
                    End If
                Case 2
                    If .rbn1_2.Checked = True Then
                        gudt項目Data(8).mintFlag = 1
                        .lblメーカー.Visible = True
                        .txtメーカーFrom.Visible = True
                        .cboメーカーFrom.Visible = True
                        .lblメーカーから.Visible = True
                        .txtメーカーTo.Visible = True
                        .cboメーカーTo.Visible = True
                        .lblメーカーNmFrom.Visible = True
                        .lblメーカーNmTo.Visible = True
                        .lblメーカーNote.Visible = True
                    End If
                Case 3
                Case 4
                Case 5
            End Select

        End With
    End Sub
    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub

    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)

        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub
    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub

    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub
    ''' <summary>
    ''' Opens the season free selection the first time field 105 gains focus. mintBakGot_e drops
    ''' repeated events for the same index, so 105 twice in a row acts once. The sequence 105, 3,
    ''' 105 passes the guard twice, but mblnkisetFree_Get still limits the selection to one opening.
    ''' </summary>
    Public Sub gFrmプリント範囲_Got(ByVal e As Integer)

        If mintBakGot_e = e Then : Exit Sub : End If
        mintBakGot_e = e

        With gFrmプリント範囲
            Select Case e
                Case 105   '季節
                    If mblnkisetFree_Get = False Then
                        .Sub季節自由選択()
                        mblnkisetFree_Get = True
                    End If
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Asks for a CSV file, then writes the header lines and data lines. The status from
    ''' pfcCSV_Write_Main picks the path: 0 writes the file, 1 and 2 show messages 21 and 22, and
    ''' any other value shows message 20.
    ''' </summary>
    Private Sub subＣＳＶ書出処理()
        Dim intStatus As Integer

        With gobjCommDB
            ' Message 26 is shown before the file chooser, and again once a file is chosen and
            ' before writing starts.
            If .FncGET_MSG(26, 26) Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"

        ' With gintIniCSV_WRITE_Last = 1 the chooser starts in the last folder used. After a fully
        ' successful write, that folder is stored in gstrIniCSV_WRITE_PATHLast, which FormClosed
        ' saves.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If

        ' The file name is the space-free title, an underscore, the program id and ".csv".
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"
        gobjCommDB.pfcCSV_Write_Main()

        ' The status is read only after pfcCSV_Write_Main returns, so title, path, name and
        ' filters must all be set before that call.
        intStatus = gobjCommDB.mintCSV_Write_Status
        If intStatus = 0 Then

            With gobjCommDB
                If .FncGET_MSG(26, 26) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            ' Data lines are written only if both header lines were written. Message 27 and the
            ' folder update happen only if every data line was written.
            If fncCSV_Write_Head() Then
                If fncCSV_Write_Item() Then
                    With gobjCommDB
                        If .FncGET_MSG(27, 27) Then
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                    End With
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                    gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                End If
            End If
        ElseIf intStatus = 1 Then
            With gobjCommDB
                If .FncGET_MSG(21, 21) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            End With
        ElseIf intStatus = 2 Then
            With gobjCommDB
                If .FncGET_MSG(22, 22) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            End With
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            End With
        End If

    End Sub
    ''' <summary>
    ''' Writes the title line, which is the space-free title with the program id in brackets,
    ''' followed by the column line. Returns True only if both writes succeed. This first write
    ''' passes False, where all later writes pass True.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean

        Dim strOUT_DATA As String

        strOUT_DATA = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf

        '戻り値は=成功true 失敗false
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strOUT_DATA) Then
            If fncCSV_Write_Title() Then
                fncCSV_Write_Head = True
            Else
                fncCSV_Write_Head = False
            End If
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            fncCSV_Write_Head = False
        End If

    End Function

    ''' <summary>
    ''' Builds the 36 column captions in the same order as the data line written by
    ''' fncCSV_Write_Item: store and its name, supplier or maker and its name, item and its name,
    ''' four figures for each month slot 1 to 6, four period totals and two remaining figures.
    ''' </summary>
    Private Function fncCSV_Write_Title() As Boolean

        Dim strOUT_DATA As String = ""
        Dim intCnt As Integer

        ' Header line B supplies the store and store-name captions plus the supplier or maker
        ' caption. gintRbn1_Type 1 chooses caption 3 and any other value caption 4, matching how
        ' subRowData_Syori fills the SUB column.
        intCnt = 2

        '見出1
        strOUT_DATA = strOUT_DATA & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm1 & ","
        strOUT_DATA = strOUT_DATA & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm2 & ","
        If gintRbn1_Type = 1 Then
            strOUT_DATA = strOUT_DATA & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm3 & ","
            strOUT_DATA = strOUT_DATA & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm3 & "名称,"
        Else
            strOUT_DATA = strOUT_DATA & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm4 & ","
            strOUT_DATA = strOUT_DATA & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm4 & "名称,"
        End If

        ' Header line A supplies the item caption and the figure captions. Month columns put the
        ' month name from subDate_SET in front, so slot 3 with caption 6 reads like "3月_" followed
        ' by that caption.
        intCnt = 1
        strOUT_DATA = strOUT_DATA & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm1 & ","
        strOUT_DATA = strOUT_DATA & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm1 & "名称,"

        strOUT_DATA = strOUT_DATA & gFromToData(1).strName & "_" & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm6 & ","
        strOUT_DATA = strOUT_DATA & gFromToData(1).strName & "_" & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm7 & ","
        strOUT_DATA = strOUT_DATA & gFromToData(1).strName & "_" & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm8 & ","
        strOUT_DATA = strOUT_DATA & gFromToData(1).strName & "_" & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm9 & ","

        strOUT_DATA = strOUT_DATA & gFromToData(2).strName & "_" & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm6 & ","
        strOUT_DATA = strOUT_DATA & gFromToData(2).strName & "_" & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm7 & ","
        strOUT_DATA = strOUT_DATA & gFromToData(2).strName & "_" & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm8 & ","
        strOUT_DATA = strOUT_DATA & gFromToData(2).strName & "_" & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm9 & ","

        strOUT_DATA = strOUT_DATA & gFromToData(3).strName & "_" & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm6 & ","
        strOUT_DATA = strOUT_DATA & gFromToData(3).strName & "_" & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm7 & ","
        strOUT_DATA = strOUT_DATA & gFromToData(3).strName & "_" & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm8 & ","
        strOUT_DATA = strOUT_DATA & gFromToData(3).strName & "_" & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm9 & ","

        strOUT_DATA = strOUT_DATA & gFromToData(4).strName & "_" & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm6 & ","
        strOUT_DATA = strOUT_DATA & gFromToData(4).strName & "_" & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm7 & ","
        strOUT_DATA = strOUT_DATA & gFromToData(4).strName & "_" & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm8 & ","
        strOUT_DATA = strOUT_DATA & gFromToData(4).strName & "_" & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm9 & ","

        strOUT_DATA = strOUT_DATA & gFromToData(5).strName & "_" & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm6 & ","
        strOUT_DATA = strOUT_DATA & gFromToData(5).strName & "_" & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm7 & ","
        strOUT_DATA = strOUT_DATA & gFromToData(5).strName & "_" & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm8 & ","

        strOUT_DATA = strOUT_DATA & gFromToData(5).strName & "_" & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm9 & ","
        strOUT_DATA = strOUT_DATA & gFromToData(6).strName & "_" & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm6 & ","
        strOUT_DATA = strOUT_DATA & gFromToData(6).strName & "_" & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm7 & ","
        strOUT_DATA = strOUT_DATA & gFromToData(6).strName & "_" & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm8 & ","
        strOUT_DATA = strOUT_DATA & gFromToData(6).strName & "_" & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm9 & ","

        ' For the totals, captions 3, 4 and 5 of line A are put in front of captions 6 and 7, 8
        ' and 9, and 10 and 11. These match the four slot-7 totals and the two differences on the
        ' data line.
        strOUT_DATA = strOUT_DATA & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm3 & "_" & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm6 & ","
        strOUT_DATA = strOUT_DATA & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm3 & "_" & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm7 & ","

        strOUT_DATA = strOUT_DATA & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm4 & "_" & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm8 & ","
        strOUT_DATA = strOUT_DATA & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm4 & "_" & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm9 & ","

        strOUT_DATA = strOUT_DATA & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm5 & "_" & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm10 & ","
        strOUT_DATA = strOUT_DATA & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm5 & "_" & gudt帳票ヘッダー項目Data(intCnt).mstrHeaderNm11 & ","

        ' Succeeds only when the common class accepts the line; otherwise message 20 is shown and
        ' False is returned.
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strOUT_DATA) Then
            fncCSV_Write_Title = True
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            fncCSV_Write_Title = False
        End If
    End Function

    ''' <summary>
    ''' Writes one CSV line per gdtbMain row, in the table's row order. Stops at the first failed
    ''' write and returns False; returns True when every line is written or the table is empty.
    ''' </summary>
    Private Function fncCSV_Write_Item() As Boolean

            Dim lngCnt As Integer
            Dim lngMax As Integer
            Dim drwDATA_ROW As DataRow
            Dim strOUT_DATA As String

            fncCSV_Write_Item = True

            lngMax = gdtbMain.Rows.Count


            With gFrmプリント範囲
                ' The progress maximum is the last row index. An empty table sets it to -1, and
                ' the loop body never runs.
                gFrmプリント範囲.CntFP.mcntFPintPbar(0) = lngMax - 1
                gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 0
                For lngCnt = 0 To lngMax - 1

                    gFrmプリント範囲.CntFP.mcntFPintPbar(1) = lngCnt
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
                    ' Rows are read by index. After the copy in Fncデータ取得実行 that order is store,
                    ' supplier or maker, then item.
                    drwDATA_ROW = gdtbMain.Rows(lngCnt)

                    strOUT_DATA = ""
                    strOUT_DATA = strOUT_DATA & Format(CInt(drwDATA_ROW("TENPO")), "#0") & ","

                    ' TENPO 99999 marks a store-total row made by subRowData_Syori, so it prints a
                    ' fixed caption instead of looking up a store name.
                    If CInt(drwDATA_ROW("TENPO")) = 99999 Then
                        strOUT_DATA = strOUT_DATA & "店舗合計,"
                    Else
                        strOUT_DATA = strOUT_DATA & fncTenpo_Nm_Get(CInt(drwDATA_ROW("TENPO"))) & ","
                    End If

                    ' SUB holds a supplier code when gintRbn1_Type is 1 and a maker code
                    ' otherwise, so the name lookup follows the same switch.
                    strOUT_DATA = strOUT_DATA & Format(CInt(drwDATA_ROW("SUB")), "#0") & ","
                    If gintRbn1_Type = 1 Then
                        strOUT_DATA = strOUT_DATA & fncSiire_Nm_Get(CInt(drwDATA_ROW("SUB"))) & ","
                    Else
                        strOUT_DATA = strOUT_DATA & fncMaker_Nm_Get(CInt(drwDATA_ROW("SUB"))) & ","
                    End If

                    strOUT_DATA = strOUT_DATA & Format(CInt(drwDATA_ROW("BUMON")), "#0") & ","
                    strOUT_DATA = strOUT_DATA & fncBumon_Nm_Get(CInt(drwDATA_ROW("BUMON"))) & ","
                    ' Figures are printed with "#0", which rounds them to whole numbers and prints
                    ' zero as "0"; 12.4 prints as "12".
                    strOUT_DATA = strOUT_DATA & Format(CDec(drwDATA_ROW("HKOSU_1")), "#0") & ","
                    strOUT_DATA = strOUT_DATA & Format(CDec(drwDATA_ROW("HDKEI_1")), "#0") & ","
                    strOUT_DATA = strOUT_DATA & Format(CDec(drwDATA_ROW("SKOSU_1")), "#0") & ","
                    strOUT_DATA = strOUT_DATA & Format(CDec(drwDATA_ROW("SDKEI_1")), "#0") & ","
                    strOUT_DATA = strOUT_DATA & Format(CDec(drwDATA_ROW("HKOSU_2")), "#0") & ","
                    strOUT_DATA = strOUT_DATA & Format(CDec(drwDATA_ROW("HDKEI_2")), "#0") & ","
                    strOUT_DATA = strOUT_DATA & Format(CDec(drwDATA_ROW("SKOSU_2")), "#0") & ","
                    strOUT_DATA = strOUT_DATA & Format(CDec(drwDATA_ROW("SDKEI_2")), "#0") & ","
                    strOUT_DATA = strOUT_DATA & Format(CDec(drwDATA_ROW("HKOSU_3")), "#0") & ","
                    strOUT_DATA = strOUT_DATA & Format(CDec(drwDATA_ROW("HDKEI_3")), "#0") & ","
                    strOUT_DATA = strOUT_DATA & Format(CDec(drwDATA_ROW("SKOSU_3")), "#0") & ","
                    strOUT_DATA = strOUT_DATA & Format(CDec(drwDATA_ROW("SDKEI_3")), "#0") & ","
                    strOUT_DATA = strOUT_DATA & Format(CDec(drwDATA_ROW("HKOSU_4")), "#0") & ","
                    strOUT_DATA = strOUT_DATA & Format(CDec(drwDATA_ROW("HDKEI_4")), "#0") & ","
                    strOUT_DATA = strOUT_DATA & Format(CDec(drwDATA_ROW("SKOSU_4")), "#0") & ","
                    strOUT_DATA = strOUT_DATA & Format(CDec(drwDATA_ROW("SDKEI_4")), "#0") & ","
                    strOUT_DATA = strOUT_DATA & Format(CDec(drwDATA_ROW("HKOSU_5")), "#0") & ","
                    strOUT_DATA = strOUT_DATA & Format(CDec(drwDATA_ROW("HDKEI_5")), "#0") & ","
                    strOUT_DATA = strOUT_DATA & Format(CDec(drwDATA_ROW("SKOSU_5")), "#0") & ","
                    strOUT_DATA = strOUT_DATA & Format(CDec(drwDATA_ROW("SDKEI_5")), "#0") & ","
                    strOUT_DATA = strOUT_DATA & Format(CDec(drwDATA_ROW("HKOSU_6")), "#0") & ","
                    strOUT_DATA = strOUT_DATA & Format(CDec(drwDATA_ROW("HDKEI_6")), "#0") & ","
                    strOUT_DATA = strOUT_DATA & Format(CDec(drwDATA_ROW("SKOSU_6")), "#0") & ","
                    strOUT_DATA = strOUT_DATA & Format(CDec(drwDATA_ROW("SDKEI_6")), "#0") & ","
                    strOUT_DATA = strOUT_DATA & Format(CDec(drwDATA_ROW("HKOSU_7")), "#0") & ","
                    strOUT_DATA = strOUT_DATA & Format(CDec(drwDATA_ROW("HDKEI_7")), "#0") & ","
                    strOUT_DATA = strOUT_DATA & Format(CDec(drwDATA_ROW("SKOSU_7")), "#0") & ","
                    strOUT_DATA = strOUT_DATA & Format(CDec(drwDATA_ROW("SDKEI_7")), "#0") & ","
                    ' The last two columns are the slot-7 order totals minus the slot-7 S totals.
                    ' HKOSU_7 of 120 and SKOSU_7 of 90 give 30, and a negative result prints with
                    ' a minus sign.
                    strOUT_DATA = strOUT_DATA & Format(CDec(drwDATA_ROW("HKOSU_7")) - CDec(drwDATA_ROW("SKOSU_7")), "#0") & ","
                    strOUT_DATA = strOUT_DATA & Format(CDec(drwDATA_ROW("HDKEI_7")) - CDec(drwDATA_ROW("SDKEI_7")), "#0") & ","

                    ' Every field ends with a comma, including the last one, so each line carries
                    ' one trailing empty field.
                    If FncCSV_Write(strOUT_DATA) = False Then
                        fncCSV_Write_Item = False
                        Exit For
                    End If
                Next

            End With

    End Function

    ''' <summary>
    ''' Appends one line through the common class. On failure it shows message 20 and returns False.
    ''' </summary>
    Private Function FncCSV_Write(ByVal strData As String) As Boolean
        FncCSV_Write = True
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) Then
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            FncCSV_Write = False
        End If
    End Function
    ''' <summary>
    ''' Folds every row of the aggregation form's result table gudtOutTable_1 into gdtbMain under
    ''' the given pass type: 1 to 6 for the first pass of a month, 11 to 16 for the second.
    ''' </summary>
    Private Sub subdtbData_To_dtbMain_Syori(ByVal intType As Integer)

        Dim I As Integer
        Dim intCNT As Integer
        Dim drwDATA_ROW As DataRow

        With gFrm集計明細

            intCNT = .gudtOutTable_1.Rows.Count

            For I = 0 To intCNT - 1
                drwDATA_ROW = .gudtOutTable_1.Rows(I)
                Call subRowData_Syori(intType, drwDATA_ROW)
            Next

        End With
    End Sub
    ''' <summary>
    ''' Copies store, supplier-or-maker and item codes, plus one quantity and one amount, from a
    ''' result row into the global gItemData. It then adds them to the per-store row, the
    ''' store-total row or both, creating a row when the key is new.
    ''' </summary>
    Private Sub subRowData_Syori(ByVal intType As Integer, ByVal dROW As DataRow)

        Dim obj(2) As Object

        gItemData.intTenpo = dROW("GTENPO")
        ' gintRbn1_Type 1 groups by GSIIRE and any other value by GMAKER. This matches the
        ' grouping slot requested in Fncデータ取得実行, so the two places must change together.
        If gintRbn1_Type = 1 Then
            gItemData.intSUB = dROW("GSIIRE")
        Else
            gItemData.intSUB = dROW("GMAKER")
        End If
        gItemData.intBUMON = dROW("GBUMON")

        ' Types 1 to 6 take the HACYU_S columns and types 11 to 16 take the SIRALL columns.
        ' Fncデータ取得実行 passes only these values.
        Select Case intType
            Case 1, 2, 3, 4, 5, 6
                gItemData.decKosu = dROW("HACYU_S_KOSU")
                gItemData.decDkei = dROW("HACYU_S_DKEI")
            Case 11, 12, 13, 14, 15, 16
                gItemData.decKosu = dROW("SIRALL_KOSU")
                gItemData.decDkei = dROW("SIRALL_DKEI")

        End Select

        Dim drFind As DataRow

        ' The object array follows the primary key order TENPO, SUB, BUMON set in
        ' subMainDataTable_Set, and Rows.Find needs that same order. Find returns Nothing for a
        ' new key, which leads to an insert.
        If gblnItemTenpo = True Then
            obj(0) = gItemData.intTenpo
            obj(1) = gItemData.intSUB
            obj(2) = gItemData.intBUMON
            drFind = gdtbMain.Rows.Find(obj)
            If drFind Is Nothing Then
                Call subMain_Insert(intType)
            Else
                Call subMain_Update(intType, drFind)
            End If
        End If

        If gblnAllTenpo = True Then
            ' This overwrites the store in gItemData, which is why the per-store block must run
            ' first. With both flags set, one source row is counted twice, once per bucket: store
            ' 3 with quantity 5 adds 5 to key (3, s, b) and 5 to (99999, s, b).
            gItemData.intTenpo = 99999
            obj(0) = gItemData.intTenpo
            obj(1) = gItemData.intSUB
            obj(2) = gItemData.intBUMON
            drFind = gdtbMain.Rows.Find(obj)
            If drFind Is Nothing Then : Call subMain_Insert(intType) : Else : Call subMain_Update(intType, drFind) : End If
        End If


    End Sub
    ''' <summary>
    ''' A new row starts from the column defaults, so every figure is 0 before subMain_Update adds
    ''' the first values. The row is added only after the update, so a later Find sees it complete.
    ''' </summary>
    Private Sub subMain_Insert(ByVal intType As Integer)
        Dim drROW As DataRow

        drROW = gdtbMain.NewRow
        drROW("TENPO") = gItemData.intTenpo
        drROW("SUB") = gItemData.intSUB
        drROW("BUMON") = gItemData.intBUMON
        Call subMain_Update(intType, drROW)

        gdtbMain.Rows.Add(drROW)

    End Sub
    ''' <summary>
    ''' Adds the quantity and amount to the slot for the type, with 1 to 6 going to H slots and 11
    ''' to 16 to S slots 1 to 6. Every type also adds to slot 7, which thus holds the six-month
    ''' total. Type 13 with quantity 4 adds 4 to both SKOSU_3 and SKOSU_7.
    ''' </summary>
    Private Sub subMain_Update(ByVal intType As Integer, ByVal rowFind As DataRow)

        Select Case intType
            Case Is = 1
                rowFind("HKOSU_1") = CDec(rowFind("HKOSU_1")) + gItemData.decKosu
                rowFind("HDKEI_1") = CDec(rowFind("HDKEI_1")) + gItemData.decDkei
                rowFind("HKOSU_7") = CDec(rowFind("HKOSU_7")) + gItemData.decKosu
                rowFind("HDKEI_7") = CDec(rowFind("HDKEI_7")) + gItemData.decDkei
            Case Is = 2
                rowFind("HKOSU_2") = CDec(rowFind("HKOSU_2")) + gItemData.decKosu
                rowFind("HDKEI_2") = CDec(rowFind("HDKEI_2")) + gItemData.decDkei
                rowFind("HKOSU_7") = CDec(rowFind("HKOSU_7")) + gItemData.decKosu
                rowFind("HDKEI_7") = CDec(rowFind("HDKEI_7")) + gItemData.decDkei
            Case Is = 3
                rowFind("HKOSU_3") = CDec(rowFind("HKOSU_3")) + gItemData.decKosu
                rowFind("HDKEI_3") = CDec(rowFind("HDKEI_3")) + gItemData.decDkei
                rowFind("HKOSU_7") = CDec(rowFind("HKOSU_7")) + gItemData.decKosu
                rowFind("HDKEI_7") = CDec(rowFind("HDKEI_7")) + gItemData.decDkei
            Case Is = 4
                rowFind("HKOSU_4") = CDec(rowFind("HKOSU_4")) + gItemData.decKosu
                rowFind("HDKEI_4") = CDec(rowFind("HDKEI_4")) + gItemData.decDkei
                rowFind("HKOSU_7") = CDec(rowFind("HKOSU_7")) + gItemData.decKosu
                rowFind("HDKEI_7") = CDec(rowFind("HDKEI_7")) + gItemData.decDkei
            Case Is = 5
                rowFind("HKOSU_5") = CDec(rowFind("HKOSU_5")) + gItemData.decKosu
                rowFind("HDKEI_5") = CDec(rowFind("HDKEI_5")) + gItemData.decDkei
                rowFind("HKOSU_7") = CDec(rowFind("HKOSU_7")) + gItemData.decKosu
                rowFind("HDKEI_7") = CDec(rowFind("HDKEI_7")) + gItemData.decDkei
            Case Is = 6
                rowFind("HKOSU_6") = CDec(rowFind("HKOSU_6")) + gItemData.decKosu
                rowFind("HDKEI_6") = CDec(rowFind("HDKEI_6")) + gItemData.decDkei
                rowFind("HKOSU_7") = CDec(rowFind("HKOSU_7")) + gItemData.decKosu
                rowFind("HDKEI_7") = CDec(rowFind("HDKEI_7")) + gItemData.decDkei

            Case Is = 11
                rowFind("SKOSU_1") = CDec(rowFind("SKOSU_1")) + gItemData.decKosu
                rowFind("SDKEI_1") = CDec(rowFind("SDKEI_1")) + gItemData.decDkei
                rowFind("SKOSU_7") = CDec(rowFind("SKOSU_7")) + gItemData.decKosu
                rowFind("SDKEI_7") = CDec(rowFind("SDKEI_7")) + gItemData.decDkei
            Case Is = 12
                rowFind("SKOSU_2") = CDec(rowFind("SKOSU_2")) + gItemData.decKosu
                rowFind("SDKEI_2") = CDec(rowFind("SDKEI_2")) + gItemData.decDkei
                rowFind("SKOSU_7") = CDec(rowFind("SKOSU_7")) + gItemData.decKosu
                rowFind("SDKEI_7") = CDec(rowFind("SDKEI_7")) + gItemData.decDkei
            Case Is = 13
                rowFind("SKOSU_3") = CDec(rowFind("SKOSU_3")) + gItemData.decKosu
                rowFind("SDKEI_3") = CDec(rowFind("SDKEI_3")) + gItemData.decDkei
                rowFind("SKOSU_7") = CDec(rowFind("SKOSU_7")) + gItemData.decKosu
                rowFind("SDKEI_7") = CDec(rowFind("SDKEI_7")) + gItemData.decDkei
            Case Is = 14
                rowFind("SKOSU_4") = CDec(rowFind("SKOSU_4")) + gItemData.decKosu
                rowFind("SDKEI_4") = CDec(rowFind("SDKEI_4")) + gItemData.decDkei
                rowFind("SKOSU_7") = CDec(rowFind("SKOSU_7")) + gItemData.decKosu
                rowFind("SDKEI_7") = CDec(rowFind("SDKEI_7")) + gItemData.decDkei
            Case Is = 15
                rowFind("SKOSU_5") = CDec(rowFind("SKOSU_5")) + gItemData.decKosu
                rowFind("SDKEI_5") = CDec(rowFind("SDKEI_5")) + gItemData.decDkei
                rowFind("SKOSU_7") = CDec(rowFind("SKOSU_7")) + gItemData.decKosu
                rowFind("SDKEI_7") = CDec(rowFind("SDKEI_7")) + gItemData.decDkei
            Case Is = 16
                rowFind("SKOSU_6") = CDec(rowFind("SKOSU_6")) + gItemData.decKosu
                rowFind("SDKEI_6") = CDec(rowFind("SDKEI_6")) + gItemData.decDkei
                rowFind("SKOSU_7") = CDec(rowFind("SKOSU_7")) + gItemData.decKosu
                rowFind("SDKEI_7") = CDec(rowFind("SDKEI_7")) + gItemData.decDkei

        End Select

    End Sub
    ''' <summary>
    ''' Defines gdtbMain: a three-column primary key TENPO, SUB and BUMON, a NAME column, and seven
    ''' slots each of HKOSU, HDKEI, SKOSU and SDKEI, all defaulting to 0. Adding a column name that
    ''' already exists throws, so this runs once, from Load.
    ''' </summary>
    Private Sub subMainDataTable_Set()

        Dim columnWork(2) As DataColumn
        gdtbMain.Clear()

        columnWork(0) = gdtbMain.Columns.Add("TENPO", GetType(Integer))
        gdtbMain.Columns("TENPO").DefaultValue = 0
        columnWork(1) = gdtbMain.Columns.Add("SUB", GetType(Int64))
        gdtbMain.Columns("SUB").DefaultValue = 0
        columnWork(2) = gdtbMain.Columns.Add("BUMON", GetType(Int64))
        gdtbMain.Columns("BUMON").DefaultValue = 0

        ' The key makes Rows.Find possible in subRowData_Syori and makes Add reject a second row
        ' with the same key.
        gdtbMain.PrimaryKey = columnWork


        gdtbMain.Columns.Add("NAME", GetType(String))
        gdtbMain.Columns("NAME").DefaultValue = ""
        gdtbMain.Columns.Add("HKOSU_1", GetType(Decimal))
        gdtbMain.Columns("HKOSU_1").DefaultValue = 0
        gdtbMain.Columns.Add("HDKEI_1", GetType(Decimal))
        gdtbMain.Columns("HDKEI_1").DefaultValue = 0
        gdtbMain.Columns.Add("SKOSU_1", GetType(Decimal))
        gdtbMain.Columns("SKOSU_1").DefaultValue = 0
        gdtbMain.Columns.Add("SDKEI_1", GetType(Decimal))
        gdtbMain.Columns("SDKEI_1").DefaultValue = 0
        gdtbMain.Columns.Add("HKOSU_2", GetType(Decimal))
        gdtbMain.Columns("HKOSU_2").DefaultValue = 0
        gdtbMain.Columns.Add("HDKEI_2", GetType(Decimal))
        gdtbMain.Columns("HDKEI_2").DefaultValue = 0
        gdtbMain.Columns.Add("SKOSU_2", GetType(Decimal))
        gdtbMain.Columns("SKOSU_2").DefaultValue = 0
        gdtbMain.Columns.Add("SDKEI_2", GetType(Decimal))
        gdtbMain.Columns("SDKEI_2").DefaultValue = 0
        gdtbMain.Columns.Add("HKOSU_3", GetType(Decimal))
        gdtbMain.Columns("HKOSU_3").DefaultValue = 0
        gdtbMain.Columns.Add("HDKEI_3", GetType(Decimal))
        gdtbMain.Columns("HDKEI_3").DefaultValue = 0
        gdtbMain.Columns.Add("SKOSU_3", GetType(Decimal))
        gdtbMain.Columns("SKOSU_3").DefaultValue = 0
        gdtbMain.Columns.Add("SDKEI_3", GetType(Decimal))
        gdtbMain.Columns("SDKEI_3").DefaultValue = 0
        gdtbMain.Columns.Add("HKOSU_4", GetType(Decimal))
        gdtbMain.Columns("HKOSU_4").DefaultValue = 0
        gdtbMain.Columns.Add("HDKEI_4", GetType(Decimal))
        gdtbMain.Columns("HDKEI_4").DefaultValue = 0
        gdtbMain.Columns.Add("SKOSU_4", GetType(Decimal))
        gdtbMain.Columns("SKOSU_4").DefaultValue = 0
        gdtbMain.Columns.Add("SDKEI_4", GetType(Decimal))
        gdtbMain.Columns("SDKEI_4").DefaultValue = 0
        gdtbMain.Columns.Add("HKOSU_5", GetType(Decimal))
        gdtbMain.Columns("HKOSU_5").DefaultValue = 0
        gdtbMain.Columns.Add("HDKEI_5", GetType(Decimal))
        gdtbMain.Columns("HDKEI_5").DefaultValue = 0
        gdtbMain.Columns.Add("SKOSU_5", GetType(Decimal))
        gdtbMain.Columns("SKOSU_5").DefaultValue = 0
        gdtbMain.Columns.Add("SDKEI_5", GetType(Decimal))
        gdtbMain.Columns("SDKEI_5").DefaultValue = 0
        gdtbMain.Columns.Add("HKOSU_6", GetType(Decimal))
        gdtbMain.Columns("HKOSU_6").DefaultValue = 0
        gdtbMain.Columns.Add("HDKEI_6", GetType(Decimal))
        gdtbMain.Columns("HDKEI_6").DefaultValue = 0
        gdtbMain.Columns.Add("SKOSU_6", GetType(Decimal))
        gdtbMain.Columns("SKOSU_6").DefaultValue = 0
        gdtbMain.Columns.Add("SDKEI_6", GetType(Decimal))
        gdtbMain.Columns("SDKEI_6").DefaultValue = 0
        gdtbMain.Columns.Add("HKOSU_7", GetType(Decimal))
        gdtbMain.Columns("HKOSU_7").DefaultValue = 0
        gdtbMain.Columns.Add("HDKEI_7", GetType(Decimal))
        gdtbMain.Columns("HDKEI_7").DefaultValue = 0
        gdtbMain.Columns.Add("SKOSU_7", GetType(Decimal))
        gdtbMain.Columns("SKOSU_7").DefaultValue = 0
        gdtbMain.Columns.Add("SDKEI_7", GetType(Decimal))
        gdtbMain.Columns("SDKEI_7").DefaultValue = 0

    End Sub

    ''' <summary>
    ''' Handles function keys from the dialog by key number: 17 opens settings, 1 ends, 5 previews,
    ''' 6 prints, 7 writes PDF and 8 writes CSV. Keys 5 to 8 first run the condition check and the
    ''' data fetch, and stop if either fails.
    ''' </summary>
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)

        Dim fPrint As New mFrmRptPrint
        Dim intStatus As Integer
        Dim FS As FrmYA0231_設定
        With gFrmプリント範囲
            ' Resets the progress bar and the message line before any action.
            .CntFP.mcntFPintPbar(0) = 20
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)
            Select Case e
                Case 17 '保存
                    '設定画面呼び出し
                    FS = New FrmYA0231_設定
                    ' The settings form is modal and disposed as soon as it closes, then the panel
                    ' is redrawn.
                    FS.ShowDialog()
                    FS.Dispose()
                    FS = Nothing
                    .CntFP.cntsubFP_Disp(1)

                Case 1
                    'Ｆ1：終了 
                    glngIni担当者 = .glngIni担当者
                    .Close()
                    Me.Close()

                Case 5
                    'Ｆ5：表示

                    If fnc実行条件チェック() = True Then

                        If Fncデータ取得実行() = True Then
                            ' gintPrintType is set before fPrint is shown: 1 for the preview key,
                            ' 2 for immediate print, 3 for PDF. It is the only difference between
                            ' the three report paths here.
                            gintPrintType = 1
                            fPrint.ShowDialog()
                            fPrint.Dispose()
                            fPrint = Nothing
                        End If
                    End If

                Case 6

                    'Ｆ6：即印字

                    If fnc実行条件チェック() = True Then

                        If Fncデータ取得実行() = True Then

                            gintPrintType = 2
                            With gobjCommDB
                                ' Message 24 is shown and the panel refreshed before the modal
                                ' report form opens; message 25 replaces it once that form closes.
                                If .FncGET_MSG(24, 24) Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                            gFrmプリント範囲.CntFP.Refresh()

                            fPrint.ShowDialog()
                            fPrint.Dispose()
                            fPrint = Nothing

                            With gobjCommDB
                                If .FncGET_MSG(25, 25) Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                        End If
                    End If
                Case 7

                    'Ｆ7：ＰＤＦ書出し

                    If fnc実行条件チェック() = True Then

                        If Fncデータ取得実行() = True Then

                            With gobjCommDB
                                If .FncGET_MSG(28, 28) Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                            ' The report form is shown for PDF only when a file was chosen, which
                            ' is status 0. Every other status has already shown its message in
                            ' fncPDFFile_Out.
                            intStatus = fncPDFFile_Out()

                            If intStatus = 0 Then

                                gintPrintType = 3
                                fPrint.ShowDialog()
                                fPrint.Dispose()
                                fPrint = Nothing
                            Else

                            End If

                        Else
                            ' When the fetch fails for PDF, the message line is cleared.
                            With gobjCommDB
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
                            End With
                            .CntFP.cntsubFP_Disp(5)
                        End If
                    End If
                Case 8

                    'F8：ＣＳＶ書出し

                    If fnc実行条件チェック() = True Then

                        ' CSV output reads gdtbMain as sorted by the fetch just completed.
                        If Fncデータ取得実行() = True Then
                            Call subＣＳＶ書出処理()
                        End If
                    End If
            End Select
        End With
        e = Nothing

    End Sub
    ''' <summary>
    ''' Returns False with message 17 when the dialog reports an input error. Otherwise it copies
    ''' the check states, stock range and week range into globals and returns True.
    ''' </summary>
    Private Function fnc実行条件チェック() As Boolean
        fnc実行条件チェック = True
        With gFrmプリント範囲

            If .mblnERR_On = True Then
                With gobjCommDB
                    If .FncGET_MSG(17, 17) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                fnc実行条件チェック = False
                Exit Function
            End If

            ' Both flags are overwritten in Fncデータ取得実行 from SubRBox_CBox_Set, so the values set
            ' there decide which rows are built.
            gblnItemTenpo = .chk1_1.Checked
            gblnAllTenpo = .chk1_2.Checked

            ' The text is converted to numbers by VB implicit conversion when assigned.
            gintZaiko_Min = .txtレポートFrom.Text       '在庫数　あり
            gintZaiko_Max = .txtレポートTo.Text

            ' The week range defaults to 0 to 99999999. The 委託 fields are read only when visible,
            ' and gblnNowWeek is set only if they hold anything else: 70 and 90 set it, while 0
            ' and 99999999 leave it False.
            gintNowWeek_S = 0
            gintNowWeek_E = 99999999
            gblnNowWeek = False     '当週以降　チェック
            If .txt委託From.Visible = True Then
                gintNowWeek_S = .txt委託From.Text
                gintNowWeek_E = .txt委託To.Text
                If gintNowWeek_S = 0 And gintNowWeek_E = 99999999 Then
                Else
                    gblnNowWeek = True
                End If
            End If

        End With

    End Function
    ''' <summary>
    ''' Translates the dialog's ranges into filter parameters of the aggregation form. Each item
    ''' with a nonzero flag either copies a free-selection list (flags 10 and 11) or sets a From/To
    ''' filter, and a range covering every value sets no filter. Item numbers map to gPara基本 slots:
    ''' store 1 to 3, class 12 to 9, product 9 to 10, register 15 to 20, 品番 16 to 26 and season 19
    ''' to 29.
    ''' </summary>
    Private Sub sub集計明細_共通項目作成()

        With gFrm集計明細

            'NnsTextbox用・・・ん・・Ver0.195用
            '店舗コードロック対応

            If gudt項目Data(1).mintFlag <> 0 Then
                ' A processing store of 99999 lets the user choose stores. Any other value forces
                ' the filter to that one store, whatever was typed.
                If gintIni処理店舗 = 99999 Then
                    If gudt項目Data(1).mintFlag = 10 Or gudt項目Data(1).mintFlag = 11 Then
                        Call sub店舗_範囲_To_集計()
                    Else
                        ' From 0 with To at least 99999 means all stores: 0 to 99999 sets no
                        ' filter, while 0 to 500 filters stores 0 to 500. The store range always
                        ' uses both fields, whatever the To-field flag says.
                        If CLng(gFrmプリント範囲.txt店舗From.Text) = 0 And _
                           CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
                            .gPara基本(3).blnWhereFlag = False
                        Else
                            .gPara基本(3).blnWhereFlag = True
                            .gPara基本(3).lngFrom = CLng(gFrmプリント範囲.txt店舗From.Text)
                            .gPara基本(3).lngTo = CLng(gFrmプリント範囲.txt店舗To.Text)
                        End If
                    End If
                Else
                    .gPara基本(3).blnWhereFlag = True
                    .gPara基本(3).lngFrom = gintIni処理店舗
                    .gPara基本(3).lngTo = gintIni処理店舗
                End If
            End If
            ' Every numeric item follows the same pattern. A full range leaves the filter off,
            ' To-field flag 1 uses From and To, and otherwise From is used for both ends, so From
            ' 12 without a To field filters exactly 12.
            If gudt項目Data(4).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt大分類From.Text) = 0 And _
                   CLng(gFrmプリント範囲.txt大分類To.Text) >= 9999 Then
                Else
                    .gPara基本(4).blnWhereFlag = True
                    If gudt項目Data(4).mintToTxtFlag = 1 Then
                        .gPara基本(4).lngFrom = CLng(gFrmプリント範囲.txt大分類From.Text)
                        .gPara基本(4).lngTo = CLng(gFrmプリント範囲.txt大分類To.Text)
                    Else
                        .gPara基本(4).lngFrom = CLng(gFrmプリント範囲.txt大分類From.Text)
                        .gPara基本(4).lngTo = CLng(gFrmプリント範囲.txt大分類From.Text)
                    End If
                End If
            End If
            If gudt項目Data(5).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt分類From.Text) = 0 And _
                   CLng(gFrmプリント範囲.txt分類To.Text) >= 9999 Then
                Else
                    .gPara基本(5).blnWhereFlag = True
                    If gudt項目Data(5).mintToTxtFlag = 1 Then
                        .gPara基本(5).lngFrom = CLng(gFrmプリント範囲.txt分類From.Text)
                        .gPara基本(5).lngTo = CLng(gFrmプリント範囲.txt分類To.Text)
                    Else
                        .gPara基本(5).lngFrom = CLng(gFrmプリント範囲.txt分類From.Text)
                        .gPara基本(5).lngTo = CLng(gFrmプリント範囲.txt分類From.Text)
                    End If
                End If
            End If
            ' Items 6, 7 and 8 also accept the free-selection flags 10 and 11, which skip the
            ' typed range entirely.
            If gudt項目Data(6).mintFlag <> 0 Then
                If gudt項目Data(6).mintFlag = 10 Or gudt項目Data(6).mintFlag = 11 Then
                    Call sub部門_範囲_To_集計()
                Else
                    If CLng(gFrmプリント範囲.txt部門From.Text) = 0 And _
                       CLng(gFrmプリント範囲.txt部門To.Text) >= 9999 Then
                    Else
                        .gPara基本(6).blnWhereFlag = True
                        If gudt項目Data(6).mintToTxtFlag = 1 Then
                            .gPara基本(6).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
                            .gPara基本(6).lngTo = CLng(gFrmプリント範囲.txt部門To.Text)
                        Else
                            .gPara基本(6).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
                            .gPara基本(6).lngTo = CLng(gFrmプリント範囲.txt部門From.Text)
                        End If
                    End If
                End If
            End If
            '仕入先の広域集計・・Ver0.19５用
            If gudt項目Data(7).mintFlag <> 0 Then

                If gudt項目Data(7).mintFlag = 10 Or gudt項目Data(7).mintFlag = 11 Then
                    Call sub仕入先_範囲_To_集計()
                Else
                    If CLng(gFrmプリント範囲.txt仕入先From.Text) = 0 And _
                        CLng(gFrmプリント範囲.txt仕入先To.Text) >= 999999 Then
                    Else
                        .gPara基本(7).blnWhereFlag = True
                        If gudt項目Data(7).mintToTxtFlag = 1 Then
                            .gPara基本(7).lngFrom = CLng(gFrmプリント範囲.txt仕入先From.Text)
                            .gPara基本(7).lngTo = CLng(gFrmプリント範囲.txt仕入先To.Text)
                        Else
                            .gPara基本(7).lngFrom = CLng(gFrmプリント範囲.txt仕入先From.Text)
                            .gPara基本(7).lngTo = CLng(gFrmプリント範囲.txt仕入先From.Text)
                        End If
                    End If
                End If
            End If
            'メーカーの広域集計・・Ver0.19５用
            If gudt項目Data(8).mintFlag <> 0 Then
                If gudt項目Data(8).mintFlag = 10 Or gudt項目Data(8).mintFlag = 11 Then
                    Call subメーカー_範囲_To_集計()
                Else

                    If CLng(gFrmプリント範囲.txtメーカーFrom.Text) = 0 And _
                        CLng(gFrmプリント範囲.txtメーカーTo.Text) >= 999999999 Then
                    Else
                        .gPara基本(8).blnWhereFlag = True
                        If gudt項目Data(8).mintToTxtFlag = 1 Then
                            .gPara基本(8).lngFrom = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
                            .gPara基本(8).lngTo = CLng(gFrmプリント範囲.txtメーカーTo.Text)
                        Else
                            .gPara基本(8).lngFrom = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
                            .gPara基本(8).lngTo = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
                        End If
                    End If
                End If
            End If
            ' The season item is used only through free selection, and no typed range is read for
            ' it.
            If gudt項目Data(19).mintFlag = 10 Or gudt項目Data(19).mintFlag = 11 Then
                Call sub季節_範囲_To_集計()
            End If
            If gudt項目Data(12).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtクラスFrom.Text) = 0 And _
                   CLng(gFrmプリント範囲.txtクラスTo.Text) >= 9999 Then
                Else
                    .gPara基本(9).blnWhereFlag = True
                    If gudt項目Data(12).mintToTxtFlag = 1 Then
                        .gPara基本(9).lngFrom = CLng(gFrmプリント範囲.txtクラスFrom.Text)
                        .gPara基本(9).lngTo = CLng(gFrmプリント範囲.txtクラスTo.Text)
                    Else
                        .gPara基本(9).lngFrom = CLng(gFrmプリント範囲.txtクラスFrom.Text)
                        .gPara基本(9).lngTo = CLng(gFrmプリント範囲.txtクラスFrom.Text)
                    End If
                End If
            End If
            ' Product tests for a nonzero flag, like items 6 to 8, but has no free-selection path,
            ' so any nonzero flag reads the typed range.
            If gudt項目Data(9).mintFlag <> 0 Then
                If CLng(gFrmプリント範囲.txt商品From.Text) = 0 And _
                CLng(gFrmプリント範囲.txt商品To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(10).blnWhereFlag = True
                    If gudt項目Data(9).mintToTxtFlag = 1 Then
                        .gPara基本(10).lngFrom = CLng(gFrmプリント範囲.txt商品From.Text)
                        .gPara基本(10).lngTo = CLng(gFrmプリント範囲.txt商品To.Text)
                    Else
                        .gPara基本(10).lngFrom = CLng(gFrmプリント範囲.txt商品From.Text)
                        .gPara基本(10).lngTo = CLng(gFrmプリント範囲.txt商品From.Text)
                    End If
                End If
            End If
            If gudt項目Data(11).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt担当者From.Text) = 0 And _
                   CLng(gFrmプリント範囲.txt担当者To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(11).blnWhereFlag = True
                    If gudt項目Data(11).mintToTxtFlag = 1 Then
                        .gPara基本(11).lngFrom = CLng(gFrmプリント範囲.txt担当者From.Text)
                        .gPara基本(11).lngTo = CLng(gFrmプリント範囲.txt担当者To.Text)
                    Else
                        .gPara基本(11).lngFrom = CLng(gFrmプリント範囲.txt担当者From.Text)
                        .gPara基本(11).lngTo = CLng(gFrmプリント範囲.txt担当者From.Text)
                    End If
                End If
            End If
            If gudt項目Data(10).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt得意先From.Text) = 0 And _
                   CLng(gFrmプリント範囲.txt得意先To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(12).blnWhereFlag = True
                    If gudt項目Data(10).mintToTxtFlag = 1 Then
                        .gPara基本(12).lngFrom = CLng(gFrmプリント範囲.txt得意先From.Text)
                        .gPara基本(12).lngTo = CLng(gFrmプリント範囲.txt得意先To.Text)
                    Else
                        .gPara基本(12).lngFrom = CLng(gFrmプリント範囲.txt得意先From.Text)
                        .gPara基本(12).lngTo = CLng(gFrmプリント範囲.txt得意先From.Text)
                    End If
                End If
            End If

            '----レジ追加
            If gudt項目Data(15).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtレジFrom.Text) = 0 And _
                   CLng(gFrmプリント範囲.txtレジTo.Text) >= 9999 Then
                Else
                    .gPara基本(20).blnWhereFlag = True
                    If gudt項目Data(15).mintToTxtFlag = 1 Then
                        .gPara基本(20).lngFrom = CLng(gFrmプリント範囲.txtレジFrom.Text)
                        .gPara基本(20).lngTo = CLng(gFrmプリント範囲.txtレジTo.Text)
                    Else
                        .gPara基本(20).lngFrom = CLng(gFrmプリント範囲.txtレジFrom.Text)
                        .gPara基本(20).lngTo = CLng(gFrmプリント範囲.txtレジFrom.Text)
                    End If
                End If
            End If
            If gudt項目Data(16).mintFlag = 1 Then
                ' Text comparison: an empty From with a To at or above fifteen "z" characters
                ' means every 品番. Otherwise the strings go to gstrHINBANFrom and gstrHINBANTo
                ' rather than to lngFrom and lngTo.
                If gFrmプリント範囲.txt品番From.Text.Trim = "" And _
                   gFrmプリント範囲.txt品番to.Text >= "zzzzzzzzzzzzzzz" Then
                Else
                    .gPara基本(26).blnWhereFlag = True
                    If gudt項目Data(16).mintToTxtFlag = 1 Then
                        .gstrHINBANFrom = gFrmプリント範囲.txt品番From.Text
                        .gstrHINBANTo = gFrmプリント範囲.txt品番to.Text
                    Else
                        .gstrHINBANFrom = gFrmプリント範囲.txt品番From.Text
                        .gstrHINBANTo = gFrmプリント範囲.txt品番From.Text
                    End If
                End If
            End If

            '----カラー追加
            If gudt項目Data(17).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtカラーFrom.Text) = 0 And _
                   CLng(gFrmプリント範囲.txtカラーTo.Text) >= 999 Then
                Else
                    .gPara基本(27).blnWhereFlag = True
                    If gudt項目Data(17).mintToTxtFlag = 1 Then
                        .gPara基本(27).lngFrom = CLng(gFrmプリント範囲.txtカラーFrom.Text)
                        .gPara基本(27).lngTo = CLng(gFrmプリント範囲.txtカラーTo.Text)
                    Else
                        .gPara基本(27).lngFrom = CLng(gFrmプリント範囲.txtカラーFrom.Text)
                        .gPara基本(27).lngTo = CLng(gFrmプリント範囲.txtカラーFrom.Text)
                    End If
                End If
            End If

            '----サイズ追加
            If gudt項目Data(18).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtサイズFrom.Text) = 0 And _
                   CLng(gFrmプリント範囲.txtサイズTo.Text) >= 999 Then
                Else
                    .gPara基本(28).blnWhereFlag = True
                    If gudt項目Data(18).mintToTxtFlag = 1 Then
                        .gPara基本(28).lngFrom = CLng(gFrmプリント範囲.txtサイズFrom.Text)
                        .gPara基本(28).lngTo = CLng(gFrmプリント範囲.txtサイズTo.Text)
                    Else
                        .gPara基本(28).lngFrom = CLng(gFrmプリント範囲.txtサイズFrom.Text)
                        .gPara基本(28).lngTo = CLng(gFrmプリント範囲.txtサイズFrom.Text)
                    End If
                End If
            End If

        End With
    End Sub
    ''' <summary>
    ''' Rebuilds the aggregation form's store list from the selection form. The array is emptied
    ''' with ReDim(-1), each selected code is appended, and the count goes into mintTENPO_Free_MAX.
    ''' If entries 0 and 2 of four are selected, the result is their two codes and a count of 2.
    ''' With none selected, the array stays empty but the filter flag is still set.
    ''' </summary>
    Private Sub sub店舗_範囲_To_集計()

        Dim I As Integer
        Dim intCnt As Integer
        Dim intMax As Integer

        intMax = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max
        With gFrm集計明細
            ' intCnt is -1 before the first hit, so after each append intCnt + 1 equals the number
            ' of codes collected.
            intCnt = -1
            .gPara基本(3).blnWhereFlag = True
            ReDim .mudtTENPO_SET(-1)
            .mintTENPO_Free_MAX = 0
            .mblnTenpoFree = True
            For I = 0 To intMax - 1
                If gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(I).blnTSEL = True Then
                    intCnt = intCnt + 1
                    .mintTENPO_Free_MAX = intCnt + 1
                    ' ReDim Preserve grows the array by one for each selected code and keeps the
                    ' codes already collected.
                    ReDim Preserve .mudtTENPO_SET(intCnt)
                    .mudtTENPO_SET(intCnt) = gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(I).intCd
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Same procedure as the store list, for items, filling mudtBUMON_SET and gPara基本(6).
    ''' </summary>
    Private Sub sub部門_範囲_To_集計()

        Dim I As Integer
        Dim intCnt As Integer
        Dim intMax As Integer

        intMax = gFrmプリント範囲.gFrm部門選択.mintBumon_Max
        With gFrm集計明細
            intCnt = -1
            .gPara基本(6).blnWhereFlag = True
            ReDim .mudtBUMON_SET(-1)
            .mintBUMON_Free_MAX = 0
            .mblnBumonFree = True
            For I = 0 To intMax - 1
                If gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(I).blnBSEL = True Then
                    intCnt = intCnt + 1
                    .mintBUMON_Free_MAX = intCnt + 1
                    ReDim Preserve .mudtBUMON_SET(intCnt)
                    .mudtBUMON_SET(intCnt) = gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(I).intCd
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Same procedure for suppliers, filling mudtSIIRE_SET and gPara基本(7).
    ''' </summary>
    Private Sub sub仕入先_範囲_To_集計()

        Dim I As Integer
        Dim intCnt As Integer
        Dim intMax As Integer

        intMax = gFrmプリント範囲.gFrm仕入選択.mintSiire_Max
        With gFrm集計明細
            intCnt = -1
            .gPara基本(7).blnWhereFlag = True
            ReDim .mudtSIIRE_SET(-1)
            .mintSIIRE_Free_MAX = 0
            .mblnSiireFree = True
            For I = 0 To intMax - 1
                If gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(I).blnSEL = True Then
                    intCnt = intCnt + 1
                    .mintSIIRE_Free_MAX = intCnt + 1
                    ReDim Preserve .mudtSIIRE_SET(intCnt)
                    .mudtSIIRE_SET(intCnt) = gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(I).intCd
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Same procedure for makers, filling mudtMAKER_SET and gPara基本(8).
    ''' </summary>
    Private Sub subメーカー_範囲_To_集計()

        Dim I As Integer
        Dim intCnt As Integer
        Dim intMax As Integer

        intMax = gFrmプリント範囲.gFrmメーカー選択.mintmaker_Max

        With gFrm集計明細
            intCnt = -1
            .gPara基本(8).blnWhereFlag = True
            ReDim .mudtMAKER_SET(-1)
            .mintMAKER_Free_MAX = 0
            .mblnMakerFree = True
            For I = 0 To intMax - 1
                If gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(I).blnSEL = True Then
                    intCnt = intCnt + 1
                    .mintMAKER_Free_MAX = intCnt + 1
                    ReDim Preserve .mudtMAKER_SET(intCnt)
                    .mudtMAKER_SET(intCnt) = gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(I).intCd
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Same procedure for seasons, filling mudtKISETU_SET and gPara基本(29).
    ''' </summary>
    Private Sub sub季節_範囲_To_集計()

        Dim I As Integer
        Dim intCnt As Integer
        Dim intMax As Integer

        intMax = gFrmプリント範囲.gFrm季節選択.mintKisetu_Max
        With gFrm集計明細
            intCnt = -1
            .gPara基本(29).blnWhereFlag = True
            ReDim .mudtKISETU_SET(-1)
            .mintKISETU_Free_MAX = 0
            .mblnKisetuFree = True
            For I = 0 To intMax - 1
                If gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(I).blnSEL = True Then
                    intCnt = intCnt + 1
                    .mintKISETU_Free_MAX = intCnt + 1
                    ReDim Preserve .mudtKISETU_SET(intCnt)
                    .mudtKISETU_SET(intCnt) = gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(I).intCd
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Asks for a PDF file in gstrIniPDF_PATH through the same common chooser as CSV and returns
    ''' its status. Status 0 shows message 29, 1 and 2 show messages 21 and 22, and any other value
    ''' shows 20. Unlike CSV, the chooser always starts from the configured PDF folder.
    ''' </summary>
    Private Function fncPDFFile_Out() As Integer
        Dim intStatus As Integer

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"

        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH

        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"
        gobjCommDB.pfcCSV_Write_Main()

        intStatus = gobjCommDB.mintCSV_Write_Status
        If intStatus = 0 Then

            With gobjCommDB
                If .FncGET_MSG(29, 29) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        ElseIf intStatus = 1 Then

            With gobjCommDB
                If .FncGET_MSG(21, 21) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        ElseIf intStatus = 2 Then
            With gobjCommDB
                If .FncGET_MSG(22, 22) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        End If
        Return intStatus
    End Function

    ''' <summary>
    ''' Fetches all figures. It reads the option states, fills six month ranges and clears gdtbMain.
    ''' For each month it then runs two aggregation passes, folded into types 1 to 6 and 11 to 16,
    ''' and finally re-sorts gdtbMain. Returns False on cancel, or when no row results, in which
    ''' case message 15 is shown.
    ''' </summary>
    Private Function Fncデータ取得実行() As Boolean

        Dim rtnDtst As DataTable
        Dim dtvSort As DataView
        Dim drv As DataRowView
        Dim intTO As Integer
        Dim intFROM As Integer
        Dim intCnt As Integer
        Dim strSort As String

        ' The sort order is store, supplier or maker, then item. Total rows with store 99999
        ' therefore follow every row whose store code is lower.
        strSort = " TENPO , SUB ,BUMON "

        Fncデータ取得実行 = True

        With gFrmプリント範囲

            ' The progress bar shows 1 at the start, 2 to 7 for the six months, 8 for the sort and
            ' 9 at the end.
            .CntFP.mcntFPintPbar(0) = 9
            .CntFP.mcntFPintPbar(1) = 1
            .CntFP.cntsubFP_Disp(6)
            .CntFP.Refresh()
            With gobjCommDB                 '抽出しています
                If .FncGET_MSG(37, 37) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            End With

        End With

        ' Option and check states must be read before subDate_SET and the passes. gintRbn1_Type
        ' decides the grouping, and the two store flags decide which rows subRowData_Syori
        ' creates.
        SubRBox_CBox_Set()
        gblnItemTenpo = gblnChk1_Flag1
        gblnAllTenpo = gblnChk1_Flag2
        ' subDate_SET fills gFromToData 1 to 6, with the oldest month in slot 1, which the loop
        ' below reads in order.
        Call subDate_SET()

        '印字用データテーブルをクリア
        gdtbMain.Clear()

        ' The first pass of each month uses month filter gPara基本(38) with gPara取得(66). Its rows go
        ' to type intCnt, so month slot 3 becomes type 3.
        If Fncデータ取得実行 = True Then
            For intCnt = 1 To 6

                gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intCnt + 1
                gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
                gFrmプリント範囲.CntFP.Refresh()

                intFROM = gFromToData(intCnt).intFrom
                intTO = gFromToData(intCnt).intTo
                With gFrm集計明細
                    ' subPara_new is called at the start of each pass, before the common filters
                    ' are rebuilt from the dialog and the month range is set. Grouping is store 0,
                    ' supplier or maker 1, and item 2.
                    .subPara_new()
                    .gintDataTableNo = 1                    '****** "設定する"　****
                    .gintBaraType = 0
                    '出力０　画面出力１　
                    .gblnFrmDisp = True
                    .gintTanaDate = 0
                    .gblnTanaJanFlag = False
                    Call sub集計明細_共通項目作成()
                    .gPara基本(38).blnWhereFlag = True
                    .gPara基本(38).lngFrom = intFROM
                    .gPara基本(38).lngTo = intTO
                    .gPara基本(3).intGroup = 0
                    If gintRbn1_Type = 1 Then
                        .gPara基本(7).intGroup = 1
                    Else
                        .gPara基本(8).intGroup = 1
                    End If
                    .gPara基本(6).intGroup = 2
                    .gPara取得(66).blnGetFlag = True
                    .gPara明細(1).blnGetFlag = True
                    .gPara明細(2).blnGetFlag = True
                    ' ShowDialog runs the aggregation form. gblnCancel True stops all remaining
                    ' passes and makes the fetch fail, which leaves gdtbMain only partly filled.
                    .ShowDialog()
                    If .gblnCancel = False Then
                        subdtbData_To_dtbMain_Syori(intCnt)
                    Else
                        Fncデータ取得実行 = False
                        Exit For
                    End If

                    .subPara_new()
                    .gintDataTableNo = 1                    '****** "設定する"　****
                    .gintBaraType = 0
                    '出力０　画面出力１　
                    .gblnFrmDisp = True
                    .gintTanaDate = 0
                    .gblnTanaJanFlag = False
                    Call sub集計明細_共通項目作成()
                    ' The second pass differs from the first only in using gPara基本(39) for the
                    ' month and gPara取得(53). Its rows go to type intCnt + 10, so month slot 3
                    ' becomes type 13.
                    .gPara基本(39).blnWhereFlag = True
                    .gPara基本(39).lngFrom = intFROM
                    .gPara基本(39).lngTo = intTO
                    .gPara基本(3).intGroup = 0
                    If gintRbn1_Type = 1 Then
                        .gPara基本(7).intGroup = 1
                    Else
                        .gPara基本(8).intGroup = 1
                    End If
                    .gPara基本(6).intGroup = 2
                    .gPara取得(53).blnGetFlag = True
                    .gPara明細(1).blnGetFlag = True
                    .gPara明細(2).blnGetFlag = True
                    .ShowDialog()
                    If .gblnCancel = False Then
                        subdtbData_To_dtbMain_Syori(intCnt + 10)
                    Else
                        Fncデータ取得実行 = False
                        Exit For
                    End If
                End With
            Next
        End If

        If Fncデータ取得実行 = True Then
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 8
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
            gFrmプリント範囲.CntFP.Refresh()
            '項目の入れ替えをする
            dtvSort = gdtbMain.DefaultView
            rtnDtst = gdtbMain.Clone
            dtvSort.Sort = strSort
            For Each drv In dtvSort
                rtnDtst.ImportRow(drv.Row)
            Next
            gdtbMain.Clear()
            gdtbMain = rtnDtst
        End If
        If Fncデータ取得実行 = True Then
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 9
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
            gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            ' Zero rows turn the result False, show message 15 and return focus to the store
            ' field. This happens when there is no matching data, or when both store checkboxes
            ' are off.
            mdecRec_Cnt = gdtbMain.Rows.Count
            If mdecRec_Cnt = 0 Then
                Fncデータ取得実行 = False
                With gobjCommDB
                    If .FncGET_MSG(15, 15) Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                gFrmプリント範囲.txt店舗From.Focus()
                gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 0
                gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
            End If
        End If
    End Function
    ''' <summary>
    ''' Derives six consecutive months ending with the month of the base date. The date manager's
    ''' result is moved to day 1, and each step back by one month is resolved through the date
    ''' manager into that month's start and end. The results go into gFromToData slots 6 down to 1.
    ''' </summary>
    Private Sub subDate_SET()

        Dim dteSTART As Date
        Dim intStart As Integer
        Dim intEnd As Integer
        Dim intIndex As Integer
        Dim intStart月 As Integer
        Dim intStart月日付 As Integer
        Dim intEnd月日付 As Integer

        ' Slashes are removed, so a date typed as yyyy/MM/dd becomes a yyyyMMdd integer.
        intStart = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")

        With gobj日付管理
            .mint週開始 = gintIni週開始曜日
            .mint期首 = gint期首
            .mint締日 = gint締日
            .mintStartDate = intStart
            .mintEndDate = intStart
            .Fnc日付範囲取得()
            .Fnc年月範囲取得()

            ' Int(x / 100) * 100 + 1 keeps the year and month and sets day 01, and the
            ' "0000/00/00" format adds the slashes CDate reads. Starting from day 1 means
            ' AddMonths never has to clip a month end.
            dteSTART = CDate(Format(CInt(Int((.mintEnd２半日付 / 100)) * 100 + 1), "0000/00/00"))

            ' Index 0 is the base month and goes to slot 6; index 5 is five months back and goes
            ' to slot 1. A base month of 2 gives months 2, 1, 12, 11, 10 and 9 in slots 6 down to
            ' 1.
            For intIndex = 0 To 5
                intEnd = Format(dteSTART.AddMonths(intIndex * -1), "yyyyMMdd")

                .mintStartDate = intEnd
                .mintEndDate = intEnd
                .Fnc日付範囲取得()
                .Fnc年月範囲取得()
                ' The month number is the yyyyMMdd value divided by 100, truncated by Int, then
                ' taken modulo 100.
                intStart月 = Int(intEnd / 100) Mod 100

                ' The start and end of each month are taken as computed by the date manager for
                ' that month, after it was given fiscal start, closing day and week start above.
                intStart月日付 = .mintStart月日付
                intEnd月日付 = .mintEnd月日付

                Select Case intIndex

                    Case 0
                        Call subDate_Set_SUB(6, intStart月, intStart月日付, intEnd月日付)
                    Case 1
                        Call subDate_Set_SUB(5, intStart月, intStart月日付, intEnd月日付)
                    Case 2
                        Call subDate_Set_SUB(4, intStart月, intStart月日付, intEnd月日付)
                    Case 3
                        Call subDate_Set_SUB(3, intStart月, intStart月日付, intEnd月日付)
                    Case 4
                        Call subDate_Set_SUB(2, intStart月, intStart月日付, intEnd月日付)
                    Case 5
                        Call subDate_Set_SUB(1, intStart月, intStart月日付, intEnd月日付)

                End Select
            Next
        End With

    End Sub


    ''' <summary>
    ''' Fills one month slot: a caption such as "3月" used as the CSV column prefix, and the From and
    ''' To integers used as that pass's period filter.
    ''' </summary>
    Private Sub subDate_Set_SUB(ByVal intType As Integer, ByVal intMonth As Integer, ByVal intDate_S As Integer, _
                          ByVal intDate_E As Integer)

        gFromToData(intType).strName = Format(intMonth, "#0") & "月"
        gFromToData(intType).intFrom = intDate_S
        gFromToData(intType).intTo = intDate_E

    End Sub

    ''' <summary>
    ''' Resets every option and check flag, then reads only the groups whose definition flag is 1.
    ''' In a radio group the first checked option wins and sets its number, 1 to 8, while an
    ''' inactive group stays at 0. If check group 1 is inactive, both store flags stay False and the
    ''' fetch produces no rows.
    ''' </summary>
    Private Sub SubRBox_CBox_Set()
        gintRbn1_Type = 0
        gintRbn2_Type = 0
        gintRbn3_Type = 0

        gblnChk1_Flag1 = False
        gblnChk1_Flag2 = False
        gblnChk1_Flag3 = False
        gblnChk1_Flag4 = False
        gblnChk1_Flag5 = False
        gblnChk1_Flag6 = False
        gblnChk1_Flag7 = False
        gblnChk1_Flag8 = False

        gblnChk2_Flag1 = False
        gblnChk2_Flag2 = False
        gblnChk2_Flag3 = False
        gblnChk2_Flag4 = False
        gblnChk2_Flag5 = False
        gblnChk2_Flag6 = False
        gblnChk2_Flag7 = False
        gblnChk2_Flag8 = False


        With gFrmプリント範囲

            If .gudtラジオボックス項目Data(1).mintFlag = 1 Then
                If .rbn1_1.Checked = True Then
                    gintRbn1_Type = 1
                ElseIf .rbn1_2.Checked = True Then
                    gintRbn1_Type = 2
                ElseIf .rbn1_3.Checked = True Then
                    gintRbn1_Type = 3
                ElseIf .rbn1_4.Checked = True Then
                    gintRbn1_Type = 4
                ElseIf .rbn1_5.Checked = True Then
                    gintRbn1_Type = 5
                ElseIf .rbn1_6.Checked = True Then
                    gintRbn1_Type = 6
                ElseIf .rbn1_7.Checked = True Then
                    gintRbn1_Type = 7
                ElseIf .rbn1_8.Checked = True Then
                    gintRbn1_Type = 8
                End If
            End If

            If .gudtラジオボックス項目Data(2).mintFlag = 1 Then
                If .rbn2_1.Checked = True Then
                    gintRbn2_Type = 1
                ElseIf .rbn2_2.Checked = True Then
                    gintRbn2_Type = 2
                ElseIf .rbn2_3.Checked = True Then
                    gintRbn2_Type = 3
                ElseIf .rbn2_4.Checked = True Then
                    gintRbn2_Type = 4
                ElseIf .rbn2_5.Checked = True Then
                    gintRbn2_Type = 5
                ElseIf .rbn2_6.Checked = True Then
                    gintRbn2_Type = 6
                ElseIf .rbn2_7.Checked = True Then
                    gintRbn2_Type = 7
                ElseIf .rbn2_8.Checked = True Then
                    gintRbn2_Type = 8
                End If

            End If
            If .gudtラジオボックス項目Data(3).mintFlag = 1 Then
                If .rbn3_1.Checked = True Then
                    gintRbn3_Type = 1
                ElseIf .rbn3_2.Checked = True Then
                    gintRbn3_Type = 2
                ElseIf .rbn3_3.Checked = True Then
                    gintRbn3_Type = 3
                ElseIf .rbn3_4.Checked = True Then
                    gintRbn3_Type = 4
                ElseIf .rbn3_5.Checked = True Then
                    gintRbn3_Type = 5
                ElseIf .rbn3_6.Checked = True Then
                    gintRbn3_Type = 6
                ElseIf .rbn3_7.Checked = True Then
                    gintRbn3_Type = 7
                ElseIf .rbn3_8.Checked = True Then
                    gintRbn3_Type = 8
                End If
            End If
            If .gudtチェックボックス項目Data(1).mintFlag = 1 Then
                If .chk1_1.Checked = True Then
                    gblnChk1_Flag1 = True
                End If
                If .chk1_2.Checked = True Then
                    gblnChk1_Flag2 = True
                End If
                If .chk1_3.Checked = True Then
                    gblnChk1_Flag3 = True
                End If
                If .chk1_4.Checked = True Then
                    gblnChk1_Flag4 = True
                End If
                If .chk1_5.Checked = True Then
                    gblnChk1_Flag5 = True
                End If
                If .chk1_6.Checked = True Then
                    gblnChk1_Flag6 = True
                End If
                If .chk1_7.Checked = True Then
                    gblnChk1_Flag7 = True
                End If
                If .chk1_8.Checked = True Then
                    gblnChk1_Flag8 = True
                End If
            End If

            If .gudtチェックボックス項目Data(2).mintFlag = 1 Then
                If .chk2_1.Checked = True Then
                    gblnChk2_Flag1 = True
                End If
                If .chk2_2.Checked = True Then
                    gblnChk2_Flag2 = True
                End If
                If .chk2_3.Checked = True Then
                    gblnChk2_Flag3 = True
                End If
                If .chk2_4.Checked = True Then
                    gblnChk2_Flag4 = True
                End If
                If .chk2_5.Checked = True Then
                    gblnChk2_Flag5 = True
                End If

                If .chk2_6.Checked = True Then
                    gblnChk2_Flag6 = True
                End If
                If .chk2_7.Checked = True Then
                    gblnChk2_Flag7 = True
                End If
                If .chk2_8.Checked = True Then
                    gblnChk2_Flag8 = True
                End If


            End If
        End With

    End Sub

End Class
