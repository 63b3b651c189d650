' Builds the criteria block and the column headings that the report prints. sub検索条件設定処理 creates an
' empty criteria table, and Sub検索条件格納 adds one row per active criterion read from gFrmプリント範囲. The
' rows are then sorted by POSY, and the sorted table plus the last row index go to Sub検索条件設定,
' which fills label slots lbl1 to lbl10 in that order. Afterwards the three radio-option labels
' and the heading labels are set from the shared header arrays. The whole sequence runs once from
' DataInitialize, before the report registers its fields.
Partial Public Class RptYA0231_Out

    ''' <summary>
    ''' Data passes through a local DataTable in a fixed order: define columns, fill, sort, display.
    ''' The table is dropped at the end, so nothing here is kept between report runs.
    ''' </summary>
    Private Sub sub検索条件設定処理()

        Dim dtbTitle1 As DataTable
        Dim dtbTitleOld As DataTable
        Dim dtvTitle As DataView
        Dim drwCol As DataRowView
        Dim strSortItem As String
        Dim intMax As Integer

        ' The table must be new and column-less, because subdtbTilet_New_Set adds its five columns
        ' without checking for existing ones.
        dtbTitleOld = New DataTable

        ' Sorting ascending by POSY makes the criteria print in POSY order rather than in the
        ' item-number order in which they are added.
        strSortItem = " POSY "

        '検索条件格納用DataTable作成
        Call subdtbTilet_New_Set(dtbTitleOld)

        '検索条件のデータを格納する
        intMax = -1
        ' intMax starts at -1 and is passed ByRef; each added row raises it by 1. Four added rows
        ' leave 3, the last row index, and no rows leave -1, which makes the display loop skip.
        Call Sub検索条件格納(dtbTitleOld, intMax)
        ' DefaultView is a view over the unsorted table; setting its Sort below does not reorder
        ' the table's own rows.
        dtvTitle = dtbTitleOld.DefaultView                      'ビュー取得
        ' Clone copies the columns and their default values but no rows, giving an empty table of
        ' the same shape to receive the sorted copy.
        dtbTitle1 = dtbTitleOld.Clone()                         '構造の取得

        ' Importing in view order makes the new table's physical row order the sorted order.
        ' Sub検索条件設定 reads rows by index, not through the view, so this copy is needed.
        dtvTitle.Sort = strSortItem                             'ビューをソート
        For Each drwCol In dtvTitle                             'ビューから順にセルに格納
            dtbTitle1.ImportRow(drwCol.Row)                     'dtbに行を追加する
        Next
        ' The old rows are cleared and the variable now points at the sorted copy. intMax stays
        ' valid because the copy has the same row count.
        dtbTitleOld.Clear()
        dtbTitleOld = dtbTitle1

        '得られた検索条件をラベルに表示
        Call Sub検索条件設定(dtbTitleOld, intMax)
        ' After display the labels hold the text, so the table is no longer needed.
        dtbTitleOld = Nothing                                   'dtbの削除

        'ﾗｼﾞｵﾎﾞﾀﾝﾃｷｽﾄ設定　ADD 2007/04/10
        Dim intI As Integer       'ｶｳﾝﾀｰ
        'ラジオボタン2設定
        intI = 2
        '　チェックボタン設定
        '      係（日付）
        If gudtラジオボックス項目Data(intI).mintFlag = 1 Then
            ' Radio entry 2 drives lbl11, shown only when its flag is 1. The text is the group
            ' name, two spaces, then the option name chosen by gintRbn2_Type, e.g. type 3 uses
            ' mstrchkNm3.
            lbl11.Visible = True
            ' A type outside 1 to 8 matches no case, so lbl11 stays visible with the text it
            ' already had.
            Select Case gintRbn2_Type
                Case 1
                    lbl11.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & _
                                    gudtラジオボックス項目Data(intI).mstrchkNm1
                Case 2
                    lbl11.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & _
                                 gudtラジオボックス項目Data(intI).mstrchkNm2
                Case 3
                    lbl11.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & _
                                 gudtラジオボックス項目Data(intI).mstrchkNm3
                Case 4
                    lbl11.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & _
                                 gudtラジオボックス項目Data(intI).mstrchkNm4
                Case 5
                    lbl11.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & _
                                 gudtラジオボックス項目Data(intI).mstrchkNm5
                Case 6
                    lbl11.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & _
                                 gudtラジオボックス項目Data(intI).mstrchkNm6
                Case 7
                    lbl11.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & _
                                 gudtラジオボックス項目Data(intI).mstrchkNm7
                Case 8
                    lbl11.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & _
                                 gudtラジオボックス項目Data(intI).mstrchkNm8
            End Select
        End If

        intI = 1
        '　チェックボタン設定
        'Add Start 2007/09/04 対応:027_006
        '      掛率選択１
        If gudtラジオボックス項目Data(intI).mintFlag = 1 Then
            ' Radio entry 1 drives lbl12, chosen by gintRbn1_Type. That same value switches the
            ' SUB name lookup and the subtotal caption in DataInitialize and FetchData.
            lbl12.Visible = True
            ' Values 1 to 8 map to mstrchkNm1 to mstrchkNm8 one to one; any other value leaves the
            ' text unchanged.
            Select Case gintRbn1_Type
                Case 1
                    lbl12.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & _
                                    gudtラジオボックス項目Data(intI).mstrchkNm1
                Case 2
                    lbl12.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & _
                                 gudtラジオボックス項目Data(intI).mstrchkNm2
                Case 3
                    lbl12.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & _
                                 gudtラジオボックス項目Data(intI).mstrchkNm3
                Case 4
                    lbl12.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & _
                                 gudtラジオボックス項目Data(intI).mstrchkNm4
                Case 5
                    lbl12.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & _
                                 gudtラジオボックス項目Data(intI).mstrchkNm5
                Case 6
                    lbl12.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & _
                                 gudtラジオボックス項目Data(intI).mstrchkNm6
                Case 7
                    lbl12.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & _
                                 gudtラジオボックス項目Data(intI).mstrchkNm7
                Case 8
                    lbl12.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & _
                                 gudtラジオボックス項目Data(intI).mstrchkNm8
            End Select
        End If
        'Add End 2007/09/04 対応:027_006

        intI = 3
        '　チェックボタン設定
        'Add Start 2007/09/04 対応:027_006
        '       掛率選択２
        If gudtラジオボックス項目Data(intI).mintFlag = 1 Then
            ' Radio entry 3 drives lbl13 with gintRbn3_Type, using the same flag test, separator
            ' and 1-to-8 mapping as the two labels above.
            lbl13.Visible = True
            Select Case gintRbn3_Type
                Case 1
                    lbl13.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & _
                                    gudtラジオボックス項目Data(intI).mstrchkNm1
                Case 2
                    lbl13.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & _
                                 gudtラジオボックス項目Data(intI).mstrchkNm2
                Case 3
                    lbl13.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & _
                                 gudtラジオボックス項目Data(intI).mstrchkNm3
                Case 4
                    lbl13.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & _
                                 gudtラジオボックス項目Data(intI).mstrchkNm4
                Case 5
                    lbl13.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & _
                                 gudtラジオボックス項目Data(intI).mstrchkNm5
                Case 6
                    lbl13.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & _
                                 gudtラジオボックス項目Data(intI).mstrchkNm6
                Case 7
                    lbl13.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & _
                                 gudtラジオボックス項目Data(intI).mstrchkNm7
                Case 8
                    lbl13.Text = gudtラジオボックス項目Data(intI).mstrGbxNm & Space(2) & _
                                 gudtラジオボックス項目Data(intI).mstrchkNm8
            End Select
        End If
        'Add End 2007/09/04 対応:027_006

        intI = 1


        ' intI is back at 1, so every header name below comes from header entry 1. lblH0_1 to
        ' lblH0_6 take the names of gFromToData entries 1 to 6 by matching index.
        lblH0_1.Text = gFromToData(1).strName
        lblH0_2.Text = gFromToData(2).strName
        lblH0_3.Text = gFromToData(3).strName
        lblH0_4.Text = gFromToData(4).strName
        lblH0_5.Text = gFromToData(5).strName
        lblH0_6.Text = gFromToData(6).strName

        ' The next three labels take header names 3, 4 and 5 of that entry, in order.
        lblH0_7.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm3
        lblH0_8.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm4
        lblH0_9.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm5

        ' lblH1_0 stands apart from the repeated column headings and takes name 1.
        lblH1_0.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm1

        ' The first heading row repeats two names: odd-numbered labels 1 to 13 get name 6,
        ' even-numbered labels 2 to 14 get name 8, and label 15 gets name 10.
        lblH1_1.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm6
        lblH1_2.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm8
        lblH1_3.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm6
        lblH1_4.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm8
        lblH1_5.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm6
        lblH1_6.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm8
        lblH1_7.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm6
        lblH1_8.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm8
        lblH1_9.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm6
        lblH1_10.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm8
        lblH1_11.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm6
        lblH1_12.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm8
        lblH1_13.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm6
        lblH1_14.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm8
        lblH1_15.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm10

        ' The second heading row mirrors the first with the next names: odd labels get name 7,
        ' even labels name 9, and label 15 name 11. Changing one name here changes all seven
        ' columns that share it.
        lblH2_1.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm7
        lblH2_2.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm9
        lblH2_3.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm7
        lblH2_4.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm9
        lblH2_5.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm7
        lblH2_6.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm9
        lblH2_7.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm7
        lblH2_8.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm9
        lblH2_9.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm7
        lblH2_10.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm9
        lblH2_11.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm7
        lblH2_12.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm9
        lblH2_13.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm7
        lblH2_14.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm9
        lblH2_15.Text = gudt帳票ヘッダー項目Data(intI).mstrHeaderNm11

    End Sub

#Region "検索条件設定関連"
    '#######################################################################################
    '　関数名    ：subdtbTilet_New_Set
    '　機能説明  ：検索条件格納用項目を定義する
    '　注意事項  ：
    '　備考      ：
    '　作成履歴  ：2007/03/02
    '＿date_____=            ＿act_________________________________________=======================
    '#######################################################################################
    Private Sub subdtbTilet_New_Set(ByRef dtbtitle As DataTable)

        '検索条件変換用DataTable作成
        dtbtitle.Clear()

        ' Column roles: NAME is the caption, POSY the sort key, FROM and To the range texts,
        ' TOFLAG whether the To half is shown. The defaults matter because a row that never sets
        ' TO or TOFLAG gets "" and 0, and TOFLAG 0 keeps the To labels hidden.
        dtbtitle.Columns.Add("NAME", GetType(String))
        dtbtitle.Columns.Add("POSY", GetType(Integer))
        dtbtitle.Columns.Add("FROM", GetType(String))
        ' Rows write this column as "TO". DataTable column lookup ignores case when no other
        ' column differs only by case, so those writes reach this column.
        dtbtitle.Columns.Add("To", GetType(String))
        dtbtitle.Columns.Add("TOFLAG", GetType(Integer))
        dtbtitle.Columns("NAME").DefaultValue = ""
        dtbtitle.Columns("POSY").DefaultValue = 0
        dtbtitle.Columns("FROM").DefaultValue = ""
        dtbtitle.Columns("To").DefaultValue = ""
        dtbtitle.Columns("TOFLAG").DefaultValue = 0

    End Sub

    '#######################################################################################
    '　関数名    ：Sub検索条件格納
    '　機能説明  ：検索条件のデータを格納する
    '　注意事項  ：
    '　備考      ：
    '　作成履歴  ：2007/03/02
    '＿date_____=            ＿act_________________________________________=======================
    '#######################################################################################
    Private Sub Sub検索条件格納(ByRef dtbTitle As DataTable, ByRef intJ As Integer)

        Dim drwNewRow   As DataRow          '作業用DataTable
        Dim intK As Integer                 '比較位置
        Dim cnt As Integer

        ' Items 1 to 23 of gudt項目Data are checked in order. There is no Case Else, so the loop
        ' bound alone limits which items are read.
        For cnt = 1 To 23

            '検索データがなければそのまま処理を継続
            With gFrmプリント範囲
                ' intK always equals cnt, so array item k pairs with Case k.
                intK = cnt                       '比較位置

                Select Case cnt                 '対象項目の位置
                Case 1  '                      'ホスト店番
                    ' Item 1 is added when its flag is 1, or when gintIni処理店舗 is not 99999 even if
                    ' the flag is off. TO and TOFLAG are written only when the setting is 99999;
                    ' otherwise the defaults leave TOFLAG 0 and only the From text prints.
                    If .gudt項目Data(intK).mintFlag = 1 Or gintIni処理店舗 <> 99999 Then
                        '２００７．０５．０１　テスト中の不具合修正
                        intJ = intJ + 1
                        drwNewRow = dtbTitle.NewRow()
                        drwNewRow("POSY") = .gudt項目Data(intK).mintPosY
                        ' Asterisks are removed from the item name, e.g. "A*B" becomes "AB".
                        drwNewRow("NAME") = Replace(.gudt項目Data(intK).mstrName, "*", "")
                        drwNewRow("FROM") = gFrmプリント範囲.txt店舗From.Text
                        If gintIni処理店舗 = 99999 Then
                            drwNewRow("TO") = gFrmプリント範囲.txt店舗To.Text
                            drwNewRow("TOFLAG") = .gudt項目Data(intK).mintToTxtFlag
                        End If
                        dtbTitle.Rows.Add(drwNewRow)
                    End If
                    'Add Start 2007.05.07 係（日付）Start
                    If .gudt項目Data(intK).mintFlag = 10 Or .gudt項目Data(intK).mintFlag = 11 Then
                        intJ = intJ + 1
                        drwNewRow = dtbTitle.NewRow()
                        drwNewRow("POSY") = .gudt項目Data(intK).mintPosY
                        drwNewRow("NAME") = Replace(.gudt項目Data(intK).mstrName, "*", "")
                        drwNewRow("FROM") = "自由選択"
                        drwNewRow("TO") = ""
                        drwNewRow("TOFLAG") = 0
                        dtbTitle.Rows.Add(drwNewRow)
                    End If
                    'Add End 2007.05.07 係（日付）End
                Case 2  '                      '年月（単月）
                    ' The month item depends on the form label's visibility, not on mintFlag, so
                    ' it follows how the form was laid out for this run.
                    If gFrmプリント範囲.lbl年月.Visible = True Then
                        intJ = intJ + 1
                        drwNewRow = dtbTitle.NewRow()
                        drwNewRow("POSY") = .gudt項目Data(intK).mintPosY
                        drwNewRow("NAME") = Replace(.gudt項目Data(intK).mstrName, "*", "")
                        drwNewRow("FROM") = gFrmプリント範囲.txt年月From.Text
                        drwNewRow("TO") = gFrmプリント範囲.txt年月To.Text
                        drwNewRow("TOFLAG") = .gudt項目Data(intK).mintToTxtFlag
                        dtbTitle.Rows.Add(drwNewRow)
                    End If
                Case 3                          '日付
                    ' The date criterion prints only when item 3's flag is 1.
                    If .gudt項目Data(intK).mintFlag = 1 Then
                        intJ = intJ + 1
                        drwNewRow = dtbTitle.NewRow()
                        drwNewRow("POSY") = .gudt項目Data(intK).mintPosY
                        drwNewRow("NAME") = Replace(.gudt項目Data(intK).mstrName, "*", "")
                        drwNewRow("FROM") = gFrmプリント範囲.txt日付From.Text
                        ' TO and TOFLAG are written only while the To box is visible; otherwise
                        ' the defaults hide the To half.
                        If gFrmプリント範囲.txt日付To.Visible = True Then
                            drwNewRow("TO") = gFrmプリント範囲.txt日付To.Text
                            drwNewRow("TOFLAG") = .gudt項目Data(intK).mintToTxtFlag
                        End If
                        dtbTitle.Rows.Add(drwNewRow)
                    End If
                ' From here each case follows one rule: flag 1 copies the item's own From and To
                ' boxes and passes its TOFLAG through. Any other flag adds nothing unless the case
                ' also checks 10 or 11.
                Case 4                          '大分類
                    If .gudt項目Data(intK).mintFlag = 1 Then
                        intJ = intJ + 1
                        drwNewRow = dtbTitle.NewRow()
                        drwNewRow("POSY") = .gudt項目Data(intK).mintPosY
                        drwNewRow("NAME") = Replace(.gudt項目Data(intK).mstrName, "*", "")
                        drwNewRow("FROM") = gFrmプリント範囲.txt大分類From.Text
                        drwNewRow("TO") = gFrmプリント範囲.txt大分類To.Text
                        drwNewRow("TOFLAG") = .gudt項目Data(intK).mintToTxtFlag
                        dtbTitle.Rows.Add(drwNewRow)
                    End If
                Case 5                          '分類
                    If .gudt項目Data(intK).mintFlag = 1 Then
                        intJ = intJ + 1
                        drwNewRow = dtbTitle.NewRow()
                        drwNewRow("POSY") = .gudt項目Data(intK).mintPosY
                        drwNewRow("NAME") = Replace(.gudt項目Data(intK).mstrName, "*", "")
                        drwNewRow("FROM") = gFrmプリント範囲.txt分類From.Text
                        drwNewRow("TO") = gFrmプリント範囲.txt分類To.Text
                        drwNewRow("TOFLAG") = .gudt項目Data(intK).mintToTxtFlag
                        dtbTitle.Rows.Add(drwNewRow)
                    End If
                Case 6                          '部門
                    If .gudt項目Data(intK).mintFlag = 1 Then
                        intJ = intJ + 1
                        drwNewRow = dtbTitle.NewRow()
                        drwNewRow("POSY") = .gudt項目Data(intK).mintPosY
                        drwNewRow("NAME") = Replace(.gudt項目Data(intK).mstrName, "*", "")
                        drwNewRow("FROM") = gFrmプリント範囲.txt部門From.Text
                        drwNewRow("TO") = gFrmプリント範囲.txt部門To.Text
                        drwNewRow("TOFLAG") = .gudt項目Data(intK).mintToTxtFlag
                        dtbTitle.Rows.Add(drwNewRow)
                    End If
                    ' Items 6, 7, 8 and 19, like item 1, also accept flags 10 and 11 and then
                    ' print the fixed caption with no range. Flag 1 and flags 10 or 11 cannot both
                    ' match, so at most one of the two blocks adds a row.
                    If .gudt項目Data(intK).mintFlag = 10 Or .gudt項目Data(intK).mintFlag = 11 Then
                        intJ = intJ + 1
                        drwNewRow = dtbTitle.NewRow()
                        drwNewRow("POSY") = .gudt項目Data(intK).mintPosY
                        drwNewRow("NAME") = Replace(.gudt項目Data(intK).mstrName, "*", "")
                        drwNewRow("FROM") = "自由選択"
                        drwNewRow("TO") = ""
                        drwNewRow("TOFLAG") = 0
                        dtbTitle.Rows.Add(drwNewRow)
                    End If
                Case 7                          '仕入先
                    If .gudt項目Data(intK).mintFlag = 1 Then
                        intJ = intJ + 1
                        drwNewRow = dtbTitle.NewRow()
                        drwNewRow("POSY") = .gudt項目Data(intK).mintPosY
                        drwNewRow("NAME") = Replace(.gudt項目Data(intK).mstrName, "*", "")
                        drwNewRow("FROM") = gFrmプリント範囲.txt仕入先From.Text
                        drwNewRow("TO") = gFrmプリント範囲.txt仕入先To.Text
                        drwNewRow("TOFLAG") = .gudt項目Data(intK).mintToTxtFlag
                        dtbTitle.Rows.Add(drwNewRow)
                    End If
                    ' Same fixed-caption row as item 6, here for item 7.
                    If .gudt項目Data(intK).mintFlag = 10 Or .gudt項目Data(intK).mintFlag = 11 Then
                        intJ = intJ + 1
                        drwNewRow = dtbTitle.NewRow()
                        drwNewRow("POSY") = .gudt項目Data(intK).mintPosY
                        drwNewRow("NAME") = Replace(.gudt項目Data(intK).mstrName, "*", "")
                        drwNewRow("FROM") = "自由選択"
                        drwNewRow("TO") = ""
                        drwNewRow("TOFLAG") = 0
                        dtbTitle.Rows.Add(drwNewRow)
                    End If
                Case 8                          'メーカー
                    If .gudt項目Data(intK).mintFlag = 1 Then
                        intJ = intJ + 1
                        drwNewRow = dtbTitle.NewRow()
                        drwNewRow("POSY") = .gudt項目Data(intK).mintPosY
                        drwNewRow("NAME") = Replace(.gudt項目Data(intK).mstrName, "*", "")
                        drwNewRow("FROM") = gFrmプリント範囲.txtメーカーFrom.Text
                        drwNewRow("TO") = gFrmプリント範囲.txtメーカーTo.Text
                        drwNewRow("TOFLAG") = .gudt項目Data(intK).mintToTxtFlag
                        dtbTitle.Rows.Add(drwNewRow)
                    End If
                    ' Same fixed-caption row for item 8.
                    If .gudt項目Data(intK).mintFlag = 10 Or .gudt項目Data(intK).mintFlag = 11 Then
                        intJ = intJ + 1
                        drwNewRow = dtbTitle.NewRow()
                        drwNewRow("POSY") = .gudt項目Data(intK).mintPosY
                        drwNewRow("NAME") = Replace(.gudt項目Data(intK).mstrName, "*", "")
                        drwNewRow("FROM") = "自由選択"
                        drwNewRow("TO") = ""
                        drwNewRow("TOFLAG") = 0
                        dtbTitle.Rows.Add(drwNewRow)
                    End If
                ' Items 9 to 18 only accept flag 1; a 10 or 11 flag on them adds no row.
                Case 9                          '商品
                    If .gudt項目Data(intK).mintFlag = 1 Then
                        intJ = intJ + 1
                        drwNewRow = dtbTitle.NewRow()
                        drwNewRow("POSY") = .gudt項目Data(intK).mintPosY
                        drwNewRow("NAME") = Replace(.gudt項目Data(intK).mstrName, "*", "")
                        drwNewRow("FROM") = gFrmプリント範囲.txt商品From.Text
                        drwNewRow("TO") = gFrmプリント範囲.txt商品To.Text
                        drwNewRow("TOFLAG") = .gudt項目Data(intK).mintToTxtFlag
                        dtbTitle.Rows.Add(drwNewRow)
                    End If
                Case 10                          '得意先
                    If .gudt項目Data(intK).mintFlag = 1 Then
                        intJ = intJ + 1
                        drwNewRow = dtbTitle.NewRow()
                        drwNewRow("POSY") = .gudt項目Data(intK).mintPosY
                        drwNewRow("NAME") = Replace(.gudt項目Data(intK).mstrName, "*", "")
                        drwNewRow("FROM") = gFrmプリント範囲.txt得意先From.Text
                        drwNewRow("TO") = gFrmプリント範囲.txt得意先To.Text
                        drwNewRow("TOFLAG") = .gudt項目Data(intK).mintToTxtFlag
                        dtbTitle.Rows.Add(drwNewRow)
                    End If
                Case 11                         '担当者
                    If .gudt項目Data(intK).mintFlag = 1 Then
                        intJ = intJ + 1
                        drwNewRow = dtbTitle.NewRow()
                        drwNewRow("POSY") = .gudt項目Data(intK).mintPosY
                        drwNewRow("NAME") = Replace(.gudt項目Data(intK).mstrName, "*", "")
                        drwNewRow("FROM") = gFrmプリント範囲.txt担当者From.Text
                        drwNewRow("TO") = gFrmプリント範囲.txt担当者To.Text
                        drwNewRow("TOFLAG") = .gudt項目Data(intK).mintToTxtFlag
                        dtbTitle.Rows.Add(drwNewRow)
                    End If
                ' Item 12 follows the flag-1 rule with its own box pair.
                Case 12
                    If .gudt項目Data(intK).mintFlag = 1 Then
                        intJ = intJ + 1
                        drwNewRow = dtbTitle.NewRow()
                        drwNewRow("POSY") = .gudt項目Data(intK).mintPosY
                        drwNewRow("NAME") = Replace(.gudt項目Data(intK).mstrName, "*", "")
                        drwNewRow("FROM") = gFrmプリント範囲.txtクラスFrom.Text
                        drwNewRow("TO") = gFrmプリント範囲.txtクラスTo.Text
                        drwNewRow("TOFLAG") = .gudt項目Data(intK).mintToTxtFlag
                        dtbTitle.Rows.Add(drwNewRow)
                    End If
                Case 13
                    If .gudt項目Data(intK).mintFlag = 1 Then
                        intJ = intJ + 1
                        drwNewRow = dtbTitle.NewRow()
                        drwNewRow("POSY") = .gudt項目Data(intK).mintPosY
                        drwNewRow("NAME") = Replace(.gudt項目Data(intK).mstrName, "*", "")
                        drwNewRow("FROM") = gFrmプリント範囲.txt委託From.Text
                        drwNewRow("TO") = gFrmプリント範囲.txt委託To.Text
                        drwNewRow("TOFLAG") = .gudt項目Data(intK).mintToTxtFlag
                        dtbTitle.Rows.Add(drwNewRow)
                    End If
                Case 14
                    If .gudt項目Data(intK).mintFlag = 1 Then
                        intJ = intJ + 1
                        drwNewRow = dtbTitle.NewRow()
                        drwNewRow("POSY") = .gudt項目Data(intK).mintPosY
                        drwNewRow("NAME") = Replace(.gudt項目Data(intK).mstrName, "*", "")
                        drwNewRow("FROM") = gFrmプリント範囲.txtレポートFrom.Text
                        drwNewRow("TO") = gFrmプリント範囲.txtレポートTo.Text
                        drwNewRow("TOFLAG") = .gudt項目Data(intK).mintToTxtFlag
                        dtbTitle.Rows.Add(drwNewRow)
                    End If
                Case 15
                    If .gudt項目Data(intK).mintFlag = 1 Then
                        intJ = intJ + 1
                        drwNewRow = dtbTitle.NewRow()
                        drwNewRow("POSY") = .gudt項目Data(intK).mintPosY
                        drwNewRow("NAME") = Replace(.gudt項目Data(intK).mstrName, "*", "")
                        drwNewRow("FROM") = gFrmプリント範囲.txtレジFrom.Text
                        drwNewRow("TO") = gFrmプリント範囲.txtレジTo.Text
                        drwNewRow("TOFLAG") = .gudt項目Data(intK).mintToTxtFlag
                        dtbTitle.Rows.Add(drwNewRow)
                    End If
                ' Item 16 reads the txt品番to box; VB names ignore case, so it is the same control
                ' whatever its casing on the form.
                Case 16
                    If .gudt項目Data(intK).mintFlag = 1 Then
                        intJ = intJ + 1
                        drwNewRow = dtbTitle.NewRow()
                        drwNewRow("POSY") = .gudt項目Data(intK).mintPosY
                        drwNewRow("NAME") = Replace(.gudt項目Data(intK).mstrName, "*", "")
                        drwNewRow("FROM") = gFrmプリント範囲.txt品番From.Text
                        drwNewRow("TO") = gFrmプリント範囲.txt品番to.Text
                        drwNewRow("TOFLAG") = .gudt項目Data(intK).mintToTxtFlag
                        dtbTitle.Rows.Add(drwNewRow)
                    End If
                Case 17
                    If .gudt項目Data(intK).mintFlag = 1 Then
                        intJ = intJ + 1
                        drwNewRow = dtbTitle.NewRow()
                        drwNewRow("POSY") = .gudt項目Data(intK).mintPosY
                        drwNewRow("NAME") = Replace(.gudt項目Data(intK).mstrName, "*", "")
                        drwNewRow("FROM") = gFrmプリント範囲.txtカラーFrom.Text
                        drwNewRow("TO") = gFrmプリント範囲.txtカラーTo.Text
                        drwNewRow("TOFLAG") = .gudt項目Data(intK).mintToTxtFlag
                        dtbTitle.Rows.Add(drwNewRow)
                    End If
                Case 18
                    If .gudt項目Data(intK).mintFlag = 1 Then
                        intJ = intJ + 1
                        drwNewRow = dtbTitle.NewRow()
                        drwNewRow("POSY") = .gudt項目Data(intK).mintPosY
                        drwNewRow("NAME") = Replace(.gudt項目Data(intK).mstrName, "*", "")
                        drwNewRow("FROM") = gFrmプリント範囲.txtサイズFrom.Text
                        drwNewRow("TO") = gFrmプリント範囲.txtサイズTo.Text
                        drwNewRow("TOFLAG") = .gudt項目Data(intK).mintToTxtFlag
                        dtbTitle.Rows.Add(drwNewRow)
                    End If
                Case 19
                    If .gudt項目Data(intK).mintFlag = 1 Then
                        intJ = intJ + 1
                        drwNewRow = dtbTitle.NewRow()
                        drwNewRow("POSY") = .gudt項目Data(intK).mintPosY
                        drwNewRow("NAME") = Replace(.gudt項目Data(intK).mstrName, "*", "")
                        drwNewRow("FROM") = gFrmプリント範囲.txt季節From.Text
                        drwNewRow("TO") = gFrmプリント範囲.txt季節To.Text
                        drwNewRow("TOFLAG") = .gudt項目Data(intK).mintToTxtFlag
                        dtbTitle.Rows.Add(drwNewRow)
                    End If
                    ' Item 19 is the last item with the flag 10 or 11 form.
                    If .gudt項目Data(intK).mintFlag = 10 Or .gudt項目Data(intK).mintFlag = 11 Then
                        intJ = intJ + 1
                        drwNewRow = dtbTitle.NewRow()
                        drwNewRow("POSY") = .gudt項目Data(intK).mintPosY
                        drwNewRow("NAME") = Replace(.gudt項目Data(intK).mstrName, "*", "")
                        drwNewRow("FROM") = "自由選択"
                        drwNewRow("TO") = ""
                        drwNewRow("TOFLAG") = 0
                        dtbTitle.Rows.Add(drwNewRow)
                    End If
                ' Items 20 to 23 each read their own date box pair. Their POSY values decide where
                ' they land after sorting.
                Case 20                         '年月日
                    If .gudt項目Data(intK).mintFlag = 1 Then
                        intJ = intJ + 1
                        drwNewRow = dtbTitle.NewRow()
                        drwNewRow("POSY") = .gudt項目Data(intK).mintPosY
                        drwNewRow("NAME") = Replace(.gudt項目Data(intK).mstrName, "*", "")
                        drwNewRow("FROM") = gFrmプリント範囲.txt年月日From.Text
                        drwNewRow("TO") = gFrmプリント範囲.txt年月日To.Text
                        drwNewRow("TOFLAG") = .gudt項目Data(intK).mintToTxtFlag
                        dtbTitle.Rows.Add(drwNewRow)
                    End If
                Case 21                         '年月日２
                    If .gudt項目Data(intK).mintFlag = 1 Then
                        intJ = intJ + 1
                        drwNewRow = dtbTitle.NewRow()
                        drwNewRow("POSY") = .gudt項目Data(intK).mintPosY
                        drwNewRow("NAME") = Replace(.gudt項目Data(intK).mstrName, "*", "")
                        drwNewRow("FROM") = gFrmプリント範囲.txt年月日２From.Text
                        drwNewRow("TO") = gFrmプリント範囲.txt年月日２To.Text
                        drwNewRow("TOFLAG") = .gudt項目Data(intK).mintToTxtFlag
                        dtbTitle.Rows.Add(drwNewRow)
                    End If
                Case 22                         '年月日３
                    If .gudt項目Data(intK).mintFlag = 1 Then
                        intJ = intJ + 1
                        drwNewRow = dtbTitle.NewRow()
                        drwNewRow("POSY") = .gudt項目Data(intK).mintPosY
                        drwNewRow("NAME") = Replace(.gudt項目Data(intK).mstrName, "*", "")
                        drwNewRow("FROM") = gFrmプリント範囲.txt年月日３From.Text
                        drwNewRow("TO") = gFrmプリント範囲.txt年月日３To.Text
                        drwNewRow("TOFLAG") = .gudt項目Data(intK).mintToTxtFlag
                        dtbTitle.Rows.Add(drwNewRow)
                    End If
                ' Item 23 closes the loop.
                Case 23                         '年月日４
                    If .gudt項目Data(intK).mintFlag = 1 Then
                        intJ = intJ + 1
                        drwNewRow = dtbTitle.NewRow()
                        drwNewRow("POSY") = .gudt項目Data(intK).mintPosY
                        drwNewRow("NAME") = Replace(.gudt項目Data(intK).mstrName, "*", "")
                        drwNewRow("FROM") = gFrmプリント範囲.txt年月日４From.Text
                        drwNewRow("TO") = gFrmプリント範囲.txt年月日４To.Text
                        drwNewRow("TOFLAG") = .gudt項目Data(intK).mintToTxtFlag
                        dtbTitle.Rows.Add(drwNewRow)
                    End If

                End Select
            End With
        Next
    End Sub

    '#######################################################################################
    '　関数名    ：Sub検索条件設定
    '　機能説明  ：検索条件のデータを設定する
    '　注意事項  ：
    '　備考      ：
    '　作成履歴  ：2007/03/02
    '＿date_____=            ＿act_________________________________________=======================
    '#######################################################################################
    Private Sub Sub検索条件設定(ByVal dtbTitle As DataTable, ByVal intmax As Integer)

        Dim drwTitle As DataRow
        Dim i As Integer

        ' Runs for indexes 0 to intmax. With intmax -1 (no criteria) the body never runs, and
        ' every criteria label keeps its current visibility and text.
        For i = 0 To intmax                                 '検索されている項目の件数回まわす
            drwTitle = dtbTitle.Rows(i)
            ' Row i fills slot i+1, so after sorting the smallest POSY goes to lbl1; e.g. POSY
            ' values 3, 1, 2 end up in lbl3, lbl1, lbl2. Only ten slots exist, so rows at index 10
            ' or more match no Case and are not shown.
            Select Case i
                Case 0         '  対象項目の位置

                    ' TOFLAG 1 reveals the Kara and To labels and writes the TO text. With 0 those
                    ' two labels are left as they were, and only the name and the From text are
                    ' shown.
                    If CType(drwTitle("TOFLAG"), Integer) = 1 Then
                        lbl1Kara.Visible = True
                        lbl1To.Visible = True
                        lbl1To.Text = CType(drwTitle("TO"), String)
                    End If
                    ' The name and From labels of a used slot are always made visible, even when
                    ' FROM is "".
                    lbl1.Visible = True
                    lbl1From.Visible = True
                    lbl1.Text = CType(drwTitle("NAME"), String)
                    lbl1From.Text = CType(drwTitle("FROM"), String)

                ' Slots 2 to 10 repeat the Case 0 steps, each with its own labels.
                Case 1
                    If CType(drwTitle("TOFLAG"), Integer) = 1 Then
                        lbl2Kara.Visible = True
                        lbl2To.Visible = True
                        lbl2To.Text = CType(drwTitle("TO"), String)
                    End If
                    lbl2.Visible = True
                    lbl2From.Visible = True
                    lbl2.Text = CType(drwTitle("NAME"), String)
                    lbl2From.Text = CType(drwTitle("FROM"), String)
                Case 2
                    If CType(drwTitle("TOFLAG"), Integer) = 1 Then
                        lbl3Kara.Visible = True
                        lbl3To.Visible = True
                        lbl3To.Text = CType(drwTitle("TO"), String)
                    End If
                    lbl3.Visible = True
                    lbl3From.Visible = True
                    lbl3.Text = CType(drwTitle("NAME"), String)
                    lbl3From.Text = CType(drwTitle("FROM"), String)
                Case 3
                    If CType(drwTitle("TOFLAG"), Integer) = 1 Then
                        lbl4Kara.Visible = True
                        lbl4To.Visible = True
                        lbl4To.Text = CType(drwTitle("TO"), String)
                    End If
                    lbl4.Visible = True
                    lbl4From.Visible = True
                    lbl4.Text = CType(drwTitle("NAME"), String)
                    lbl4From.Text = CType(drwTitle("FROM"), String)
                Case 4
                    If CType(drwTitle("TOFLAG"), Integer) = 1 Then
                        lbl5Kara.Visible = True
                        lbl5To.Visible = True
                        lbl5To.Text = CType(drwTitle("TO"), String)
                    End If
                    lbl5.Visible = True
                    lbl5From.Visible = True
                    lbl5.Text = CType(drwTitle("NAME"), String)
                    lbl5From.Text = CType(drwTitle("FROM"), String)
                Case 5
                    If CType(drwTitle("TOFLAG"), Integer) = 1 Then
                        lbl6Kara.Visible = True
                        lbl6To.Visible = True
                        lbl6To.Text = CType(drwTitle("TO"), String)
                    End If
                    lbl6.Visible = True
                    lbl6From.Visible = True
                    lbl6.Text = CType(drwTitle("NAME"), String)
                    lbl6From.Text = CType(drwTitle("FROM"), String)
                ' Slot 7 follows the same rules.
                Case 6
                    If CType(drwTitle("TOFLAG"), Integer) = 1 Then
                        lbl7Kara.Visible = True
                        lbl7To.Visible = True
                        lbl7To.Text = CType(drwTitle("TO"), String)
                    End If
                    lbl7.Visible = True
                    lbl7From.Visible = True
                    lbl7.Text = CType(drwTitle("NAME"), String)
                    lbl7From.Text = CType(drwTitle("FROM"), String)
                Case 7
                    If CType(drwTitle("TOFLAG"), Integer) = 1 Then
                        lbl8Kara.Visible = True
                        lbl8To.Visible = True
                        lbl8To.Text = CType(drwTitle("TO"), String)
                    End If
                    lbl8.Visible = True
                    lbl8From.Visible = True
                    lbl8.Text = CType(drwTitle("NAME"), String)
                    lbl8From.Text = CType(drwTitle("FROM"), String)
                Case 8
                    If CType(drwTitle("TOFLAG"), Integer) = 1 Then
                        lbl9Kara.Visible = True
                        lbl9To.Visible = True
                        lbl9To.Text = CType(drwTitle("TO"), String)
                    End If
                    lbl9.Visible = True
                    lbl9From.Visible = True
                    lbl9.Text = CType(drwTitle("NAME"), String)
                    lbl9From.Text = CType(drwTitle("FROM"), String)
                ' Slot 10 is the last; an eleventh criterion has no labels.
                Case 9
                    If CType(drwTitle("TOFLAG"), Integer) = 1 Then
                        lbl10Kara.Visible = True
                        lbl10To.Visible = True
                        lbl10To.Text = CType(drwTitle("TO"), String)
                    End If
                    lbl10.Visible = True
                    lbl10From.Visible = True
                    lbl10.Text = CType(drwTitle("NAME"), String)
                    lbl10From.Text = CType(drwTitle("FROM"), String)
            End Select
        Next i
    End Sub
#End Region

End Class
