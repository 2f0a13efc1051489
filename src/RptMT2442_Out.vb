' Builds an ActiveReports stock report from the shared table gdtbMain: one detail row per table
' row, with total footers for SUB1, item, maker and store. DataInitialize registers the unbound
' fields, fills the header from the print-range form and the choice globals, and sets the progress
' bar maximum. FetchData then feeds one row per call, driven by the counter mintI, until it passes
' the row count read at construction. Each Format handler recomputes gross profit, margin and
' turnover from its own section's text boxes, and the footers reset the shared counter
' mintShadeRow to restart row shading. The globals gintRbn1_Type, gintRbn2_Type and gintRbn3_Type
' pick the breakdown columns, the title suffix and the turnover basis.
Option Explicit On
Imports System.Drawing.Printing

''' <summary>
''' Records reach the report through the FetchData event rather than a bound source, so every value
''' shown in a detail row is written into Fields by this class.
''' </summary>
Public Class RptMT2442_Out
    Inherits DataDynamics.ActiveReports.ActiveReport

    ''' <summary>
    ''' Index of the next gdtbMain row that FetchData reads. It starts at 0 and only grows;
    ''' DataInitialize does not reset it.
    ''' </summary>
    Dim mintI As Integer = 0
    ''' <summary>
    ''' Shading counter shared by Detail_Format and the group footers. An odd value prints a White
    ''' row and an even value a WhiteSmoke row; each footer sets it to 0 or 1 to choose the first
    ''' colour of the next group.
    ''' </summary>
    Dim mintShadeRow As Integer = 1
    Dim mintGyo As Integer
    Dim mintDataMax As Integer
    ''' <summary>
    ''' Read once when the instance is constructed, so gdtbMain must already hold its final rows.
    ''' Rows added later are never fetched, and an empty table gives a report with no detail rows.
    ''' </summary>
    Dim mintDetailMax As Integer = gdtbMain.Rows.Count
    Dim mintMaxPage As Integer
    Dim mintPage As Integer

    Dim mbln1LinePrint As Boolean
    ''' <summary>
    ''' Row currently being copied into the fields; only FetchData assigns it.
    ''' </summary>
    Dim mRow_Main As DataRow

    Public Sub New()
        MyBase.New()
        InitializeReport()
    End Sub

    ''' <summary>
    ''' Computes the SUB1 footer's derived figures from the totals already shown in its text boxes.
    ''' The formatted text is converted back to Decimal, so each box must hold text that converts to
    ''' a number, thousands separators included. The item and maker footers and Detail_Format repeat
    ''' the same formulas with other controls, so a change to a formula belongs in all four places.
    ''' </summary>
    Private Sub subＳＵＢ１計ﾃﾞｰﾀ設定()

        Dim decSalesCost, decSalesPrice, decOpenStock, decCloseStock, decSales, decAvgStock As Decimal

        ''回転数
        decSalesCost = txtSUB_URIALL_DKEI.Text
        decSalesPrice = txtSUB_URIALL_UKEI.Text

        ' Gross profit is selling price minus cost and prints even when the margin is blank. For
        ' example 1,000 - 700 prints 300, and a negative result prints with a minus sign.
        txtSUB_SORI.Text = Format(decSalesPrice - decSalesCost, "####,###,##0")
        ' Margin is blank when either amount is below 1, which covers zero (so no division by
        ' zero) and negative totals. Otherwise 1,000 and 700 give (1000 - 700) / 1000 = 0.3, and
        ' the % in the pattern multiplies by 100, so 30.00% prints.
        If decSalesCost < 1 Or decSalesPrice < 1 Then
            txtSUB_SORIRITU.Text = ""
        Else
            txtSUB_SORIRITU.Text = Format((decSalesPrice - decSalesCost) / decSalesPrice, "##0.00%")
        End If

        ' "1" uses selling-price columns (UKEI), "2" cost columns (DKEI) and "3" quantities
        ' (KOSU). The same choice sets the (売)/(原)/(数) suffix on the turnover heading. Any other
        ' value leaves the stock and sales figures at 0, so turnover prints blank.
        Select Case gintRbn3_Type
            Case "1"

                decOpenStock = txtSUB_SZAI_TA_UKEI.Text
                decCloseStock = txtSUB_EZAI_TY_UKEI.Text
                decSales = txtSUB_URIALL_UKEI.Text
            Case "2"
                decOpenStock = txtSUB_SZAI_TA_DKEI.Text
                decCloseStock = txtSUB_EZAI_TY_DKEI.Text
                decSales = txtSUB_URIALL_DKEI.Text
            Case "3"
                decOpenStock = txtSUB_SZAI_TA_KOSU.Text
                decCloseStock = txtSUB_EZAI_TY_KOSU.Text
                decSales = txtSUB_URIALL_KOSU.Text
        End Select
        ' Average stock is the mean of opening and closing stock: 400 and 600 give 500, and sales
        ' of 1,000 then print a turnover of 2.00. An average or sales figure below 1 blanks the
        ' value, so zero stock never reaches the division.
        decAvgStock = (decOpenStock + decCloseStock) / 2
        If decAvgStock < 1 Or decSales < 1 Then
            txtKAITEN_S.Text = ""
        Else
            txtKAITEN_S.Text = Format(decSales / decAvgStock, "#0.00")
        End If
    End Sub
    ''' <summary>
    ''' Same calculation as the SUB1 footer, applied to the item footer's txtHINBAN_* boxes, with
    ''' turnover written to txtKAITEN_H. Only GrpFHINBAN_Format calls it.
    ''' </summary>
    Private Sub sub品番計ﾃﾞｰﾀ設定()

        Dim decSalesCost, decSalesPrice, decOpenStock, decCloseStock, decSales, decAvgStock As Decimal

        ''回転数
        decSalesCost = txtHINBAN_URIALL_DKEI.Text
        decSalesPrice = txtHINBAN_URIALL_UKEI.Text

        txtHINBAN_SORI.Text = Format(decSalesPrice - decSalesCost, "####,###,##0")
        If decSalesCost < 1 Or decSalesPrice < 1 Then
            txtHINBAN_SORIRITU.Text = ""
        Else
            txtHINBAN_SORIRITU.Text = Format((decSalesPrice - decSalesCost) / decSalesPrice, "##0.00%")
        End If

        ' The basis switch matches the SUB1 footer's. With a value outside "1" to "3", all three
        ' figures stay 0 and txtKAITEN_H prints blank.
        Select Case gintRbn3_Type
            Case "1"

                decOpenStock = txtHINBAN_SZAI_TA_UKEI.Text
                decCloseStock = txtHINBAN_EZAI_TY_UKEI.Text
                decSales = txtHINBAN_URIALL_UKEI.Text
            Case "2"
                decOpenStock = txtHINBAN_SZAI_TA_DKEI.Text
                decCloseStock = txtHINBAN_EZAI_TY_DKEI.Text
                decSales = txtHINBAN_URIALL_DKEI.Text
            Case "3"
                decOpenStock = txtHINBAN_SZAI_TA_KOSU.Text
                decCloseStock = txtHINBAN_EZAI_TY_KOSU.Text
                decSales = txtHINBAN_URIALL_KOSU.Text
        End Select
        decAvgStock = (decOpenStock + decCloseStock) / 2
        If decAvgStock < 1 Or decSales < 1 Then
            txtKAITEN_H.Text = ""
        Else
            txtKAITEN_H.Text = Format(decSales / decAvgStock, "#0.00")
        End If
    End Sub
    ''' <summary>
    ''' Same calculation for the maker footer, reading the txtDBNRI_* boxes and writing turnover to
    ''' txtKAITEN_M. Only GrpFMAKER_Format calls it.
    ''' </summary>
    Private Sub subメーカー計ﾃﾞｰﾀ設定()

        Dim decSalesCost, decSalesPrice, decOpenStock, decCloseStock, decSales, decAvgStock As Decimal

        ''回転数
        decSalesCost = txtDBNRI_URIALL_DKEI.Text
        decSalesPrice = txtDBNRI_URIALL_UKEI.Text

        txtDBNRI_SORI.Text = Format(decSalesPrice - decSalesCost, "####,###,##0")

        If decSalesCost < 1 Or decSalesPrice < 1 Then
            txtDBNRI_SORIRITU.Text = ""
        Else
            txtDBNRI_SORIRITU.Text = Format((decSalesPrice - decSalesCost) / decSalesPrice, "##0.00%")
        End If

        Select Case gintRbn3_Type
            Case "1"
                decOpenStock = txtDBNRI_SZAI_TA_UKEI.Text
                decCloseStock = txtDBNRI_EZAI_TY_UKEI.Text
                decSales = txtDBNRI_URIALL_UKEI.Text
            Case "2"
                decOpenStock = txtDBNRI_SZAI_TA_DKEI.Text
                decCloseStock = txtDBNRI_EZAI_TY_DKEI.Text
                decSales = txtDBNRI_URIALL_DKEI.Text
            Case "3"
                decOpenStock = txtDBNRI_SZAI_TA_KOSU.Text
                decCloseStock = txtDBNRI_EZAI_TY_KOSU.Text
                decSales = txtDBNRI_URIALL_KOSU.Text
        End Select
        decAvgStock = (decOpenStock + decCloseStock) / 2
        If decAvgStock < 1 Or decSales < 1 Then
            txtKAITEN_M.Text = ""
        Else
            txtKAITEN_M.Text = Format(decSales / decAvgStock, "#0.00")
        End If
    End Sub
    ''' <summary>
    ''' The store footer computes only gross profit and margin from its txtTENPO_* boxes. No
    ''' turnover is calculated here, so the basis choice has no effect on this footer.
    ''' </summary>
    Private Sub sub店舗計ﾃﾞｰﾀ設定()

        Dim decSalesCost, decSalesPrice As Decimal

        ''回転数
        decSalesCost = txtTENPO_URIALL_DKEI.Text
        decSalesPrice = txtTENPO_URIALL_UKEI.Text

        txtTENPO_SORI.Text = Format(decSalesPrice - decSalesCost, "####,###,##0")
        If decSalesCost < 1 Or decSalesPrice < 1 Then
            txtTENPO_SORIRITU.Text = ""
        Else
            txtTENPO_SORIRITU.Text = Format((decSalesPrice - decSalesCost) / decSalesPrice, "##0.00%")
        End If

    End Sub

    '初期値設定
    Private Sub RptMT2442_Out_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DataInitialize
        ' With the total-page setting at 1, the page-number text and its label are hidden and
        ' Label6 moves to a fixed position. txtTotalPage then runs its summary over the whole
        ' report instead of resetting.
        If gintIniTotalPage = 1 Then
            Label6.Left = 9.66
            txtTotalPage.SummaryRunning = DataDynamics.ActiveReports.SummaryRunning.All
            txtPage.Visible = False
            Label5.Visible = False
        End If

        ' Header text is filled before the fields are registered. It reads only the print-range
        ' form and the global setting arrays, not gdtbMain.
        Call sub検索条件設定処理()
        ' The maker and store footers are made visible here. The SUB1 footer's visibility is
        ' decided separately in GrpFSUB1_Format each time it formats.
        Me.GrpFMAKER.Visible = True
        Me.GrpFTENPO.Visible = True


        Dim Field As DataDynamics.ActiveReports.Field

        ' Registers the unbound fields by name, and FetchData writes these names for each row. The
        ' four *_KEY fields carry the codes that identify a row's store, maker, item and SUB1; the
        ' other fields hold display text and formatted amounts. The variable Field keeps only the
        ' last field added and is not read afterwards.
        Field = Me.Fields.Add("PGMID")
        Field = Me.Fields.Add("VER")
        Field = Me.Fields.Add("SEQ")
        Field = Me.Fields.Add("DATE")
        Field = Me.Fields.Add("TITLE")
        Field = Me.Fields.Add("H_TENPO_CD")
        Field = Me.Fields.Add("H_TENPO_NM")
        Field = Me.Fields.Add("H_MAKER_CD")
        Field = Me.Fields.Add("H_MAKER_NM")
        Field = Me.Fields.Add("HINBAN_CD")
        Field = Me.Fields.Add("HINBAN_NM")
        Field = Me.Fields.Add("SUB1_CD")
        Field = Me.Fields.Add("SUB1_NM")
        Field = Me.Fields.Add("SUB2_CD")
        Field = Me.Fields.Add("SUB2_NM")
        Field = Me.Fields.Add("TENPO_KEY")
        Field = Me.Fields.Add("MAKER_KEY")
        Field = Me.Fields.Add("HINBAN_KEY")
        Field = Me.Fields.Add("SUB1_KEY")
        Field = Me.Fields.Add("SZAI_TA_KOSU")
        Field = Me.Fields.Add("SZAI_TA_DKEI")
        Field = Me.Fields.Add("SZAI_TA_UKEI")
        Field = Me.Fields.Add("SIRALL_KOSU")
        Field = Me.Fields.Add("SIRALL_DKEI")
        Field = Me.Fields.Add("SIRALL_UKEI")
        Field = Me.Fields.Add("URIALL_KOSU")
        Field = Me.Fields.Add("URIALL_DKEI")
        Field = Me.Fields.Add("URIALL_UKEI")
        Field = Me.Fields.Add("URIALL_NEBI")
        Field = Me.Fields.Add("IDO_I_KOSU")
        Field = Me.Fields.Add("IDO_I_DKEI")
        Field = Me.Fields.Add("IDO_I_UKEI")
        Field = Me.Fields.Add("IDO_O_KOSU")
        Field = Me.Fields.Add("IDO_O_DKEI")
        Field = Me.Fields.Add("IDO_O_UKEI")
        Field = Me.Fields.Add("ZAI_R_KOSU")
        Field = Me.Fields.Add("ZAI_R_DKEI")
        Field = Me.Fields.Add("ZAI_R_UKEI")
        Field = Me.Fields.Add("EZAI_TY_KOSU")
        Field = Me.Fields.Add("EZAI_TY_DKEI")
        Field = Me.Fields.Add("EZAI_TY_UKEI")
        Field = Me.Fields.Add("TASSEI")
        Field = Me.Fields.Add("YOSAN")
        Field = Me.Fields.Add("NYU_KOSU")
        Field = Me.Fields.Add("NYU_DKEI")
        Field = Me.Fields.Add("NYU_UKEI")

        ' Starting at 1 makes the first detail row White (odd) and the second WhiteSmoke.
        mintShadeRow = 1

        mintPage = 0
        mintGyo = 0
        mbln1LinePrint = True

        ' The title suffix follows the period choice: "3" monthly, "5" yearly, "6" a chosen
        ' period. Any other value leaves TITLE without a value.
        Select Case gintRbn2_Type
            Case "3"
                Me.Fields("TITLE").Value = gHeaderTitle & "（月次）"
            Case "5"
                Me.Fields("TITLE").Value = gHeaderTitle & "（年次）"
            Case "6"
                Me.Fields("TITLE").Value = gHeaderTitle & "（期間指定）"
        End Select
        Me.Fields("PGMID").Value = gstrPGMID
        Me.Fields("VER").Value = gstrVER
        Me.Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")
        ' The print timestamp is formatted once here, so every page shows the same date and time.
        Me.Fields("DATE").Value = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")

        ' Slot 0 of the progress array receives the total row count; FetchData writes the number
        ' of rows read so far into slot 1.
        gcntFP.mcntFPintPbar(0) = mintDetailMax
    End Sub
    ''' <summary>
    ''' Called by the report engine once per record. It copies row mintI of gdtbMain into the fields
    ''' and formats every amount as text. It derives the discount, achievement and receipt figures,
    ''' then advances mintI and refreshes the progress display. Setting eArgs.EOF to True ends the
    ''' detail loop.
    ''' </summary>
    Private Sub RptMT2442_Out_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles MyBase.FetchData

        ' With N rows the valid indexes are 0 to N-1, so the call after the last row (mintI = N)
        ' ends the data. With N = 0, the first call already ends it.
        If mintI > mintDetailMax - 1 Then
            eArgs.EOF = True
            Exit Sub
        End If

        With gdtbMain
            mRow_Main = gdtbMain.Rows(mintI)
            ''ヘッダキー
            Me.Fields("TENPO_KEY").Value = Format(mRow_Main("TENPO"), "####0")

            ' MAKER_KEY combines store and maker into one number, so the same maker under two
            ' stores gives two different keys. Store 12 and maker 345 give 12 * 100000000 + 345 =
            ' 1200000345. The two codes stay separate only while maker codes are below 100000000;
            ' CLng keeps store 99999 times 100000000 within range.
            Me.Fields("MAKER_KEY").Value = Format(CLng(mRow_Main("TENPO")) * 100000000 + CLng(mRow_Main("MAKER")), "####0")

            ' HINBAN_KEY is text: the store padded to 5 digits, the maker padded to 8, then the
            ' item code untrimmed. Store 12, maker 345 and item A1 give 0001200000345A1.
            Me.Fields("HINBAN_KEY").Value = Format(CLng(mRow_Main("TENPO")), "00000") &
                                            Format(CLng(mRow_Main("MAKER")), "00000000") &
                                            CStr(mRow_Main("HINBAN"))

            ' SUB1_KEY holds the raw SUB1 column text, with no padding or trimming.
            Me.Fields("SUB1_KEY").Value = CStr(mRow_Main("SUB1"))

            Me.Fields("H_TENPO_CD").Value = Format(mRow_Main("TENPO"), "####0")

            ' Store code 99999 gets the fixed name 店舗合計 instead of a name lookup.
            If CInt(mRow_Main("TENPO")) = 99999 Then
                Me.Fields("H_TENPO_NM").Value = "店舗合計"
            Else
                Me.Fields("H_TENPO_NM").Value = gFnc店舗名称取得(CInt(mRow_Main("TENPO")))
            End If

            Me.Fields("H_MAKER_CD").Value = Format(mRow_Main("MAKER"), "#0")
            Me.Fields("H_MAKER_NM").Value = gFncメーカー名称取得(CInt(mRow_Main("MAKER")))

            ' The item code is trimmed both for display and for the name lookup, unlike in
            ' HINBAN_KEY. The lookup also passes the maker code, so the name depends on maker and
            ' item together.
            Me.Fields("HINBAN_CD").Value = CStr(mRow_Main("HINBAN")).Trim
            Me.Fields("HINBAN_NM").Value = gFnc品番名称取得(CInt(mRow_Main("MAKER")), CStr(mRow_Main("HINBAN")).Trim)

            ''ヘッダより
            Select Case gintRbn1_Type
                ' Breakdown choice: "1" colour only and "2" size only, both in the SUB2 columns
                ' with SUB1 blank; "3" colour then size; "4" size then colour. The lblH42/lblH43
                ' headings in sub検索条件設定処理 use the same order. Any other value assigns nothing to
                ' the four SUB fields.
                Case "1"
                    Me.Fields("SUB1_CD").Value = ""
                    Me.Fields("SUB1_NM").Value = ""
                    Me.Fields("SUB2_CD").Value = Format(CInt(mRow_Main("COLOR")), "####0")
                    Me.Fields("SUB2_NM").Value = CStr(mRow_Main("COLORNM"))
                Case "2"
                    Me.Fields("SUB1_CD").Value = ""
                    Me.Fields("SUB1_NM").Value = ""
                    Me.Fields("SUB2_CD").Value = Format(CInt(mRow_Main("SIZE")), "####0")
                    Me.Fields("SUB2_NM").Value = CStr(mRow_Main("SIZENM"))
                Case "3"
                    Me.Fields("SUB1_CD").Value = Format(CInt(mRow_Main("COLOR")), "####0")
                    Me.Fields("SUB1_NM").Value = CStr(mRow_Main("COLORNM"))
                    Me.Fields("SUB2_CD").Value = Format(CInt(mRow_Main("SIZE")), "####0")
                    Me.Fields("SUB2_NM").Value = CStr(mRow_Main("SIZENM"))
                Case "4"
                    Me.Fields("SUB1_CD").Value = Format(CInt(mRow_Main("SIZE")), "####0")
                    Me.Fields("SUB1_NM").Value = CStr(mRow_Main("SIZENM"))
                    Me.Fields("SUB2_CD").Value = Format(CInt(mRow_Main("COLOR")), "####0")
                    Me.Fields("SUB2_NM").Value = CStr(mRow_Main("COLORNM"))
            End Select

            ''データより
            Me.Fields("SZAI_TA_KOSU").Value = Format(mRow_Main("SZAI_TA_KOSU"), "####,###,##0")
            ' Every amount is stored as formatted text with thousands separators. The Format
            ' handlers read these strings back through their text boxes and convert them to
            ' Decimal.
            Me.Fields("SZAI_TA_DKEI").Value = Format(mRow_Main("SZAI_TA_DKEI"), "####,###,##0")
            Me.Fields("SZAI_TA_UKEI").Value = Format(mRow_Main("SZAI_TA_UKEI"), "####,###,##0")
            Me.Fields("SIRALL_KOSU").Value = Format(mRow_Main("SIRALL_KOSU"), "####,###,##0")
            Me.Fields("SIRALL_DKEI").Value = Format(mRow_Main("SIRALL_DKEI"), "####,###,##0")
            Me.Fields("SIRALL_UKEI").Value = Format(mRow_Main("SIRALL_UKEI"), "####,###,##0")
            Me.Fields("URIALL_KOSU").Value = Format(mRow_Main("URIALL_KOSU"), "####,###,##0")
            Me.Fields("URIALL_DKEI").Value = Format(mRow_Main("URIALL_DKEI"), "####,###,##0")
            ' The printed URIALL_UKEI field takes the URIALL_URKEI column. URIALL_NEBI is the
            ' URIALL_UKEI column minus URIALL_URKEI: 10,000 and 9,200 give 800. CDec needs both
            ' columns non-null on every row.
            Me.Fields("URIALL_UKEI").Value = Format(mRow_Main("URIALL_URKEI"), "####,###,##0")
            Me.Fields("URIALL_NEBI").Value = Format(CDec(mRow_Main("URIALL_UKEI")) - CDec(mRow_Main("URIALL_URKEI")), "####,###,##0")

            Me.Fields("IDO_I_KOSU").Value = Format(mRow_Main("IDO_I_KOSU"), "####,###,##0")
            Me.Fields("IDO_I_DKEI").Value = Format(mRow_Main("IDO_I_DKEI"), "####,###,##0")
            Me.Fields("IDO_I_UKEI").Value = Format(mRow_Main("IDO_I_UKEI"), "####,###,##0")
            Me.Fields("IDO_O_KOSU").Value = Format(mRow_Main("IDO_O_KOSU"), "####,###,##0")
            Me.Fields("IDO_O_DKEI").Value = Format(mRow_Main("IDO_O_DKEI"), "####,###,##0")
            Me.Fields("IDO_O_UKEI").Value = Format(mRow_Main("IDO_O_UKEI"), "####,###,##0")
            Me.Fields("ZAI_R_KOSU").Value = Format(mRow_Main("ZAI_R_KOSU"), "####,###,##0")
            Me.Fields("ZAI_R_DKEI").Value = Format(mRow_Main("ZAI_R_DKEI"), "####,###,##0")
            Me.Fields("ZAI_R_UKEI").Value = Format(mRow_Main("ZAI_R_UKEI"), "####,###,##0")
            Me.Fields("EZAI_TY_KOSU").Value = Format(mRow_Main("EZAI_TY_KOSU"), "####,###,##0")
            Me.Fields("EZAI_TY_DKEI").Value = Format(mRow_Main("EZAI_TY_DKEI"), "####,###,##0")
            Me.Fields("EZAI_TY_UKEI").Value = Format(mRow_Main("EZAI_TY_UKEI"), "####,###,##0")

            ' YOS_B_ZAIKO supplies the budget column, and the achievement rate below measures
            ' closing stock at cost against it.
            Me.Fields("YOSAN").Value = Format(mRow_Main("YOS_B_ZAIKO"), "####,###,##0")

            ''達成率
            If CDec(mRow_Main("YOS_B_ZAIKO")) = 0 Or CDec(mRow_Main("EZAI_TY_DKEI")) = 0 Then
                Me.Fields("TASSEI").Value = ""
            Else
                ' Achievement is closing stock at cost divided by the budget, times 100, with the
                ' % sign appended as text: 800 against 1,000 prints 80.00%. It is blank when
                ' either value is 0; negative values still divide.
                Me.Fields("TASSEI").Value = Format(((CDec(mRow_Main("EZAI_TY_DKEI")) / CDec(mRow_Main("YOS_B_ZAIKO"))) * 100), "###0.00") & "%"
            End If

            ''予算
            Me.Fields("YOSAN").Value = Format(mRow_Main("YOS_B_ZAIKO"), "####,###,##0")

            ' Receipts are the sum of purchases, transfers in and transfers out, each taken as
            ' stored: 10 + 5 + 2 prints 17. The same sum is repeated for the cost and price
            ' columns.
            Me.Fields("NYU_KOSU").Value = Format(CDec(mRow_Main("SIRALL_KOSU")) + CDec(mRow_Main("IDO_I_KOSU")) + CDec(mRow_Main("IDO_O_KOSU")), "####,###,##0")
            Me.Fields("NYU_DKEI").Value = Format(CDec(mRow_Main("SIRALL_DKEI")) + CDec(mRow_Main("IDO_I_DKEI")) + CDec(mRow_Main("IDO_O_DKEI")), "####,###,##0")
            Me.Fields("NYU_UKEI").Value = Format(CDec(mRow_Main("SIRALL_UKEI")) + CDec(mRow_Main("IDO_I_UKEI")) + CDec(mRow_Main("IDO_O_UKEI")), "####,###,##0")


            ' mintI advances only after every field is set, so the next call reads the following
            ' row.
            mintI += 1

            gcntFP.mcntFPintPbar(1) = mintI
            ' Refreshes the progress display after each row, using the count just written to slot
            ' 1.
            gcntFP.cntsubFP_Disp(6)

            ' EOF False tells the engine this call produced a record to print.
            eArgs.EOF = False
        End With


    End Sub
    '各セクション毎の処理
    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format

        ' Copies this detail row's store and maker codes and names into the lblHH_* labels. Each
        ' group footer does the same from its own labels, so these labels hold the values of the
        ' section formatted last.
        lblHH_TENPO_NM.Text = lblD_Tenpo_NM.Text
        lblHH_TENPO_CD.Text = lblD_Tenpo_CD.Text
        lblHH_MAKER_NM.Text = lblD_Maker_NM.Text
        lblHH_MAKER_CD.Text = lblD_Maker_CD.Text

        ' Adds one table-of-contents entry per detail row. The backslashes split it into store,
        ' maker and item levels, so rows under the same store and maker nest together.
        Me.Detail.AddBookmark("(店舗：" & lblD_Tenpo_CD.Text & ")" & lblD_Tenpo_NM.Text _
                              & "\(メーカー：" & lblD_Maker_CD.Text & ")" & lblD_Maker_NM.Text _
                              & "\(品番：" & lblD_Hinban.Text & ")")


        ' After a SUB1, item or maker footer mintShadeRow is 0, so the next group's first row is
        ' shaded. After a store footer it is 1, and the first row is white.
        If mintShadeRow Mod 2 = 0 Then
            Me.Detail.BackColor = Color.WhiteSmoke
        Else
            Me.Detail.BackColor = Color.White
        End If

        ' The counter increments after the colour is chosen, so consecutive rows alternate until a
        ' footer resets it.
        mintShadeRow = mintShadeRow + 1

        ' The detail row applies the same gross profit, margin and turnover formulas as the
        ' footers, reading this section's own text boxes, which must therefore hold numeric text.
        Dim decSalesCost, decSalesPrice, decOpenStock, decCloseStock, decSales, decAvgStock As Decimal

        ''回転数
        decSalesCost = txtURIALL_DKEI.Text
        decSalesPrice = txtURIALL_UKEI.Text

        txtSORI.Text = Format(decSalesPrice - decSalesCost, "####,###,##0")
        If decSalesCost < 1 Or decSalesPrice < 1 Then
            txtSORIRITU.Text = ""
        Else
            txtSORIRITU.Text = Format((decSalesPrice - decSalesCost) / decSalesPrice, "##0.00%")
        End If

        ' The basis switch matches the footers'. With a value outside "1" to "3", the detail
        ' turnover prints blank.
        Select Case gintRbn3_Type
            Case "1"

                decOpenStock = txtSZAI_TA_UKEI.Text
                decCloseStock = txtEZAI_TY_UKEI.Text
                decSales = txtURIALL_UKEI.Text
            Case "2"
                decOpenStock = txtSZAI_TA_DKEI.Text
                decCloseStock = txtEZAI_TY_DKEI.Text
                decSales = txtURIALL_DKEI.Text
            Case "3"
                decOpenStock = txtSZAI_TA_KOSU.Text
                decCloseStock = txtEZAI_TY_KOSU.Text
                decSales = txtURIALL_KOSU.Text
        End Select
        decAvgStock = (decOpenStock + decCloseStock) / 2
        If decAvgStock < 1 Or decSales < 1 Then
            txtKAITEN.Text = ""
        Else
            txtKAITEN.Text = Format(decSales / decAvgStock, "#0.00")
        End If

    End Sub
    Private Sub PageHeader_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageHeader.Format
    End Sub
    ''' <summary>
    ''' Footer after each SUB1 group. It is hidden for breakdown choices "1" and "2", where
    ''' FetchData leaves SUB1_CD and SUB1_NM blank; for other choices it fills in the SUB1 totals.
    ''' </summary>
    Private Sub GrpFSUB1_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpFSUB1.Format


        lblHH_TENPO_NM.Text = lblS_Tenpo_NM.Text
        lblHH_TENPO_CD.Text = lblS_Tenpo_CD.Text
        lblHH_MAKER_NM.Text = lblS_Maker_NM.Text
        lblHH_MAKER_CD.Text = lblS_Maker_CD.Text

        ' Set visible again on each call, because a value of False set for an earlier group would
        ' otherwise stay on the section.
        Me.GrpFSUB1.Visible = True

        Select Case gintRbn1_Type
            Case "1"
                Me.GrpFSUB1.Visible = False
            Case "2"
                Me.GrpFSUB1.Visible = False
            Case Else
                Call subＳＵＢ１計ﾃﾞｰﾀ設定()
        End Select
        ' Runs even when the footer has just been hidden, so shading restarts at every SUB1 break
        ' whatever the breakdown choice.
        mintShadeRow = 0
    End Sub

    Private Sub GrpFHINBAN_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpFHINBAN.Format
        lblHH_TENPO_NM.Text = lblH_Tenpo_NM.Text
        lblHH_TENPO_CD.Text = lblH_Tenpo_CD.Text
        lblHH_MAKER_NM.Text = lblH_Maker_NM.Text
        lblHH_MAKER_CD.Text = lblH_Maker_CD.Text

        ' The item totals are computed after the header labels are copied; the calculation reads
        ' only the txtHINBAN_* boxes, so the two steps do not depend on each other.
        Call sub品番計ﾃﾞｰﾀ設定()
        mintShadeRow = 0
    End Sub
    Private Sub GrpFMAKER_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpFMAKER.Format
        lblHH_TENPO_NM.Text = lblM_Tenpo_NM.Text
        lblHH_TENPO_CD.Text = lblM_Tenpo_CD.Text
        lblHH_MAKER_NM.Text = lblM_Maker_NM.Text
        lblHH_MAKER_CD.Text = lblM_Maker_CD.Text

        ' The maker totals come from the txtDBNRI_* boxes and write turnover to txtKAITEN_M.
        Call subメーカー計ﾃﾞｰﾀ設定()
        mintShadeRow = 0
    End Sub
    Private Sub GrpFTENPO_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpFTENPO.Format
        lblHH_TENPO_NM.Text = lblT_Tenpo_NM.Text
        lblHH_TENPO_CD.Text = lblT_Tenpo_CD.Text
        lblHH_MAKER_NM.Text = lblT_Maker_NM.Text
        lblHH_MAKER_CD.Text = lblT_Maker_CD.Text

        ' Only gross profit and margin are produced for the store total.
        Call sub店舗計ﾃﾞｰﾀ設定()
        mintShadeRow = 1
    End Sub

    ''' <summary>
    ''' Fills the page-header condition block and the column headings. Conditions are collected from
    ''' the print-range form, sorted by POSY, and then passed to Sub検索条件設定, which fills at most ten
    ''' label sets. After that, the three choice labels and every heading text are set from the
    ''' global setting arrays.
    ''' </summary>
    Private Sub sub検索条件設定処理()
        Dim dtbTitle As DataTable
        dtbTitle = New DataTable

        Dim intmaxidx As Integer
        Dim strSort As String
        Dim dtvTitle As DataView
        Dim dtrView As DataRowView
        Dim dtbTitleSort As DataTable
        Dim objEnum As IEnumerator

        strSort = " POSY "

        ''ヘッダＴＢＬ初期化処理
        Call subdtbTitle_New_Set(dtbTitle)

        ' intmaxidx starts at -1 and rises by one for each row Sub検索条件格納 adds, so it ends as the
        ' last row index. With no conditions it stays -1, and Sub検索条件設定 runs its loop zero times.
        intmaxidx = -1
        Call Sub検索条件格納(dtbTitle, intmaxidx)

        dtvTitle = dtbTitle.DefaultView
        ' Clone copies the columns and their defaults but no rows. The loop below fills the clone
        ' in the view's POSY order using ImportRow.
        dtbTitleSort = dtbTitle.Clone
        dtvTitle.Sort = strSort

        ' The Finally block disposes the enumerator if it supports IDisposable. If GetEnumerator
        ' itself fails, objEnum is Nothing, the TypeOf test is False, and the original error is
        ' passed on.
        Try
            ' Enumeratorオブジェクトの取得
            objEnum = dtvTitle.GetEnumerator
            '反復処理
            Do While objEnum.MoveNext
                dtrView = CType(objEnum.Current, DataRowView)
                dtbTitleSort.ImportRow(dtrView.Row)
            Loop
        Finally
            ' 破棄可能な場合、オブジェクトを破棄する
            If TypeOf objEnum Is IDisposable Then
                CType(objEnum, IDisposable).Dispose()
            End If
        End Try

        ' Empties the unsorted table. From here dtbTitle refers to the sorted copy.
        dtbTitle.Clear()
        dtbTitle = dtbTitleSort

        ' Row indexes 0 to intmaxidx now follow POSY order, which is the order of the label sets
        ' lbl1 to lbl10.
        Call Sub検索条件設定(dtbTitle, intmaxidx)

        dtbTitle = Nothing


        Dim i As Integer

        ' lbl11 shows radio group 2 with the option chosen by gintRbn2_Type: the group name, two
        ' spaces, then option name 1 to 8. If the group's flag is not 1, or the choice is outside
        ' 1 to 8, lbl11 keeps its layout text and visibility.
        i = 2
        If gudtラジオボックス項目Data(i).mintFlag = 1 Then
            Me.lbl11.Visible = True
            Select Case gintRbn2_Type
                Case 1
                    Me.lbl11.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm1
                Case 2
                    Me.lbl11.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm2
                Case 3
                    Me.lbl11.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm3
                Case 4
                    Me.lbl11.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm4
                Case 5
                    Me.lbl11.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm5
                Case 6
                    Me.lbl11.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm6
                Case 7
                    Me.lbl11.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm7
                Case 8
                    Me.lbl11.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm8
            End Select
        End If


        ' lbl12 pairs radio group 1 with gintRbn1_Type, the same breakdown choice FetchData uses
        ' to fill the SUB columns.
        i = 1
        If gudtラジオボックス項目Data(i).mintFlag = 1 Then
            Me.lbl12.Visible = True
            Select Case gintRbn1_Type
                Case 1
                    Me.lbl12.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm1
                Case 2
                    Me.lbl12.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm2
                Case 3
                    Me.lbl12.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm3
                Case 4
                    Me.lbl12.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm4
                Case 5
                    Me.lbl12.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm5
                Case 6
                    Me.lbl12.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm6
                Case 7
                    Me.lbl12.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm7
                Case 8
                    Me.lbl12.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm8
            End Select

        End If


        ' lbl13 pairs radio group 3 with gintRbn3_Type, the basis that the Format handlers use for
        ' turnover.
        i = 3
        If gudtラジオボックス項目Data(i).mintFlag = 1 Then
            Me.lbl13.Visible = True
            Select Case gintRbn3_Type
                Case 1
                    Me.lbl13.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm1
                Case 2
                    Me.lbl13.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm2
                Case 3
                    Me.lbl13.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm3
                Case 4
                    Me.lbl13.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm4
                Case 5
                    Me.lbl13.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm5
                Case 6
                    Me.lbl13.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm6
                Case 7
                    Me.lbl13.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm7
                Case 8
                    Me.lbl13.Text = gudtラジオボックス項目Data(i).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(i).mstrchkNm8
            End Select

        End If

        ' Heading row 1 comes from entry 1: lblH03 to lblH18 take header names 3 to 18 in order.
        i = 1
        Me.lblH03.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm3
        Me.lblH04.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm4
        Me.lblH05.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm5
        Me.lblH06.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm6
        Me.lblH07.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm7
        Me.lblH08.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm8
        Me.lblH09.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm9
        Me.lblH10.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm10
        Me.lblH11.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm11
        Me.lblH12.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm12
        Me.lblH13.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm13
        Me.lblH14.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm14
        Me.lblH15.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm15
        Me.lblH16.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm16
        Me.lblH17.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm17
        Me.lblH18.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm18
        ' The turnover heading uses name 19, or 回転数 when that name is empty. The basis suffix is
        ' then appended, giving for example 回転数(原) for choice "2"; other choices add no suffix.
        If gudt帳票ヘッダー項目Data(i).mstrHeaderNm19 = "" Then
            Me.lblH23.Text = "回転数"
        Else
            Me.lblH23.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm19
        End If

        Select Case gintRbn3_Type
            Case "1"
                Me.lblH23.Text = Me.lblH23.Text & "(売)"

            Case "2"
                Me.lblH23.Text = Me.lblH23.Text & "(原)"

            Case "3"
                Me.lblH23.Text = Me.lblH23.Text & "(数)"

        End Select

        ' Heading row 2 and the footer captions come from entry 2.
        i = 2

        Me.lblH41.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm5

        ' The sub headings follow the same order as the SUB1/SUB2 fields in FetchData, so lblH42
        ' is blank for choices "1" and "2". A code label is hidden when gintCOLOR_Type or
        ' gintSIZE_Type is "1", in whichever column that attribute occupies for the chosen layout.
        Select Case gintRbn1_Type
            Case "1"
                Me.lblH42.Text = ""
                Me.lblH43.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm7
                If gintCOLOR_Type = "1" Then
                    Me.lblSUB2_CD.Visible = False
                End If
            Case "2"
                Me.lblH42.Text = ""
                Me.lblH43.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm8
                If gintSIZE_Type = "1" Then
                    Me.lblSUB2_CD.Visible = False
                End If
            Case "3"
                Me.lblH42.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm7
                Me.lblH43.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm8
                If gintCOLOR_Type = "1" Then
                    Me.lblSUB1_CD.Visible = False
                End If
                If gintSIZE_Type = "1" Then
                    Me.lblSUB2_CD.Visible = False
                End If
            Case "4"
                Me.lblH42.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm8
                Me.lblH43.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm7
                If gintSIZE_Type = "1" Then
                    Me.lblSUB1_CD.Visible = False
                End If
                If gintCOLOR_Type = "1" Then
                    Me.lblSUB2_CD.Visible = False
                End If
        End Select

        ' The store and maker captions get a trailing colon. Each footer caption wraps a trimmed
        ' entry-2 name as [name合計], so a name X prints [X合計].
        Me.lblHTenpo.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm1.Trim & ":"
        Me.lblHMAKER.Text = gudt帳票ヘッダー項目Data(i).mstrHeaderNm3.Trim & ":"
        Me.lblT_NAME.Text = "[" & gudt帳票ヘッダー項目Data(2).mstrHeaderNm1.Trim & "合計]"
        Me.lblM_NAME.Text = "[" & gudt帳票ヘッダー項目Data(2).mstrHeaderNm3.Trim & "合計]"
        Me.lblH_Name.Text = "[" & gudt帳票ヘッダー項目Data(2).mstrHeaderNm5.Trim & "合計]"

    End Sub
    ''' <summary>
    ''' Gives the new, empty table its five condition columns. The defaults matter: rows that never
    ''' set To or TOFLAG read back as an empty string and 0, so Sub検索条件設定 leaves their から and To
    ''' labels hidden. Calling this on a table that already has these columns would fail on the
    ''' duplicate names.
    ''' </summary>
    Private Sub subdtbTitle_New_Set(ByRef dtbtitle As DataTable)

        dtbtitle.Clear()
        dtbtitle.Columns.Add("NAME", GetType(String)) ''見出し（項目名）
        dtbtitle.Columns.Add("POSY", GetType(Integer))  ''並び順
        dtbtitle.Columns.Add("FROM", GetType(String)) ''見出し（項目値）から
        ' Some code writes this column as "TO". A DataTable column lookup falls back to a
        ' case-insensitive match, so both spellings reach this column.
        dtbtitle.Columns.Add("To", GetType(String)) ''見出し（項目値）まで
        dtbtitle.Columns.Add("TOFLAG", GetType(Integer))  ''"から""まで"出力有；1 無し;0

        ''デフォルト値設定
        dtbtitle.Columns("NAME").DefaultValue = ""
        dtbtitle.Columns("POSY").DefaultValue = 0
        dtbtitle.Columns("FROM").DefaultValue = ""
        dtbtitle.Columns("To").DefaultValue = ""
        dtbtitle.Columns("TOFLAG").DefaultValue = 0

    End Sub

    ''' <summary>
    ''' Walks condition entries 1 to 23 on the print-range form. For each condition that should
    ''' print, it adds a row with the name (asterisks removed), POSY and From text, plus the To text
    ''' and its flag where a range applies. intJ is ByRef and rises by one for each added row.
    ''' Entries 1, 6, 7, 8 and 19 can also add a row reading 自由選択, with no range, when their flag is
    ''' 10 or 11.
    ''' </summary>
    Private Sub Sub検索条件格納(ByRef dtbTitle As DataTable, ByRef intJ As Integer)
        Dim i As Integer
        Dim rowTitle As DataRow

        For i = 1 To 23
            With gFrmプリント範囲
                With .gudt項目Data(i)  ''データ
                    Select Case i
                        Case 1
                            ''店舗
                            If .mintFlag = 1 Or gintIni処理店舗 <> 99999 Then
                                intJ = intJ + 1
                                rowTitle = dtbTitle.NewRow

                                rowTitle.Item("POSY") = .mintPosY
                                rowTitle.Item("NAME") = Replace(.mstrName, "*", "")

                                rowTitle.Item("FROM") = gFrmプリント範囲.txt店舗From.Text
                                If gintIni処理店舗 = 99999 Then
                                    rowTitle.Item("TO") = gFrmプリント範囲.txt店舗To.Text
                                    rowTitle.Item("TOFLAG") = .mintToTxtFlag
                                End If

                                dtbTitle.Rows.Add(rowTitle)
                            End If
                            ' Flag 10 or 11 adds a separate 自由選択 row. When a single store is set,
                            ' this row follows the store row, so two rows share the same POSY.
                            If .mintFlag = 10 Or .mintFlag = 11 Then
                                intJ = intJ + 1
                                rowTitle = dtbTitle.NewRow

                                rowTitle.Item("POSY") = .mintPosY
                                rowTitle.Item("NAME") = Replace(.mstrName, "*", "")

                                rowTitle.Item("FROM") = "自由選択"
                                rowTitle.Item("To") = ""
                                rowTitle.Item("TOFLAG") = 0

                                dtbTitle.Rows.Add(rowTitle)

                            End If

                        Case 2
                            ''年月
                            If gFrmプリント範囲.lbl年月.Visible = True Then
                                intJ = intJ + 1
                                rowTitle = dtbTitle.NewRow

                                rowTitle.Item("POSY") = .mintPosY
                                rowTitle.Item("NAME") = Replace(.mstrName, "*", "")

                                rowTitle.Item("FROM") = gFrmプリント範囲.txt年月From.Text
                                rowTitle.Item("To") = gFrmプリント範囲.txt年月To.Text
                                rowTitle.Item("TOFLAG") = .mintToTxtFlag

                                dtbTitle.Rows.Add(rowTitle)
                            End If
                        Case 3
                            ''日付
                            If .mintFlag = 1 Then
                                intJ = intJ + 1
                                rowTitle = dtbTitle.NewRow

                                rowTitle.Item("POSY") = .mintPosY
                                rowTitle.Item("NAME") = Replace(.mstrName, "*", "")

                                rowTitle.Item("FROM") = gFrmプリント範囲.txt日付From.Text
                                ' The date leaves To empty and TOFLAG at 0 unless the To box is
                                ' visible, which gives a single-date line.
                                If gFrmプリント範囲.txt日付To.Visible = True Then
                                    rowTitle.Item("To") = gFrmプリント範囲.txt日付To.Text
                                    rowTitle.Item("TOFLAG") = .mintToTxtFlag
                                End If

                                dtbTitle.Rows.Add(rowTitle)
                            End If

                        ' Entries 4 to 23 follow one pattern: flag 1 adds a From/To row whose
                        ' TOFLAG comes from the entry, so whether the range prints is set per
                        ' entry.
                        Case 4
                            ''大分類
                            If .mintFlag = 1 Then
                                intJ = intJ + 1
                                rowTitle = dtbTitle.NewRow

                                rowTitle.Item("POSY") = .mintPosY
                                rowTitle.Item("NAME") = Replace(.mstrName, "*", "")

                                rowTitle.Item("FROM") = gFrmプリント範囲.txt大分類From.Text
                                rowTitle.Item("To") = gFrmプリント範囲.txt大分類To.Text
                                rowTitle.Item("TOFLAG") = .mintToTxtFlag

                                dtbTitle.Rows.Add(rowTitle)
                            End If

                        Case 5
                            ''分類
                            If .mintFlag = 1 Then
                                intJ = intJ + 1
                                rowTitle = dtbTitle.NewRow

                                rowTitle.Item("POSY") = .mintPosY
                                rowTitle.Item("NAME") = Replace(.mstrName, "*", "")

                                rowTitle.Item("FROM") = gFrmプリント範囲.txt分類From.Text
                                rowTitle.Item("To") = gFrmプリント範囲.txt分類To.Text
                                rowTitle.Item("TOFLAG") = .mintToTxtFlag

                                dtbTitle.Rows.Add(rowTitle)
                            End If

                        Case 6
                            ''部門
                            If .mintFlag = 1 Then
                                intJ = intJ + 1
                                rowTitle = dtbTitle.NewRow

                                rowTitle.Item("POSY") = .mintPosY
                                rowTitle.Item("NAME") = Replace(.mstrName, "*", "")

                                rowTitle.Item("FROM") = gFrmプリント範囲.txt部門From.Text
                                rowTitle.Item("To") = gFrmプリント範囲.txt部門To.Text
                                rowTitle.Item("TOFLAG") = .mintToTxtFlag

                                dtbTitle.Rows.Add(rowTitle)
                            End If
                            If .mintFlag = 10 Or .mintFlag = 11 Then
                                intJ = intJ + 1
                                rowTitle = dtbTitle.NewRow

                                rowTitle.Item("POSY") = .mintPosY
                                rowTitle.Item("NAME") = Replace(.mstrName, "*", "")

                                rowTitle.Item("FROM") = "自由選択"
                                rowTitle.Item("To") = ""
                                rowTitle.Item("TOFLAG") = 0
                                dtbTitle.Rows.Add(rowTitle)
                            End If

                        Case 7
                            ''仕入先
                            If .mintFlag = 1 Then
                                intJ = intJ + 1
                                rowTitle = dtbTitle.NewRow

                                rowTitle.Item("POSY") = .mintPosY
                                rowTitle.Item("NAME") = Replace(.mstrName, "*", "")

                                rowTitle.Item("FROM") = gFrmプリント範囲.txt仕入先From.Text
                                rowTitle.Item("To") = gFrmプリント範囲.txt仕入先To.Text
                                rowTitle.Item("TOFLAG") = .mintToTxtFlag

                                dtbTitle.Rows.Add(rowTitle)
                            End If
                            If .mintFlag = 10 Or .mintFlag = 11 Then
                                intJ = intJ + 1
                                rowTitle = dtbTitle.NewRow

                                rowTitle.Item("POSY") = .mintPosY
                                rowTitle.Item("NAME") = Replace(.mstrName, "*", "")

                                rowTitle.Item("FROM") = "自由選択"
                                rowTitle.Item("To") = ""
                                rowTitle.Item("TOFLAG") = 0
                                dtbTitle.Rows.Add(rowTitle)
                            End If

                        Case 8
                            ''メーカー
                            If .mintFlag = 1 Then
                                intJ = intJ + 1
                                rowTitle = dtbTitle.NewRow

                                rowTitle.Item("POSY") = .mintPosY
                                rowTitle.Item("NAME") = Replace(.mstrName, "*", "")

                                rowTitle.Item("FROM") = gFrmプリント範囲.txtメーカーFrom.Text
                                rowTitle.Item("To") = gFrmプリント範囲.txtメーカーTo.Text
                                rowTitle.Item("TOFLAG") = .mintToTxtFlag

                                dtbTitle.Rows.Add(rowTitle)
                            End If
                            If .mintFlag = 10 Or .mintFlag = 11 Then
                                intJ = intJ + 1
                                rowTitle = dtbTitle.NewRow

                                rowTitle.Item("POSY") = .mintPosY
                                rowTitle.Item("NAME") = Replace(.mstrName, "*", "")

                                rowTitle.Item("FROM") = "自由選択"
                                rowTitle.Item("To") = ""
                                rowTitle.Item("TOFLAG") = 0
                                dtbTitle.Rows.Add(rowTitle)
                            End If

                        Case 9
                            ''商品
                            If .mintFlag = 1 Then
                                intJ = intJ + 1
                                rowTitle = dtbTitle.NewRow

                                rowTitle.Item("POSY") = .mintPosY
                                rowTitle.Item("NAME") = Replace(.mstrName, "*", "")

                                rowTitle.Item("FROM") = gFrmプリント範囲.txt商品From.Text
                                rowTitle.Item("To") = gFrmプリント範囲.txt商品To.Text
                                rowTitle.Item("TOFLAG") = .mintToTxtFlag

                                dtbTitle.Rows.Add(rowTitle)
                            End If


                        Case 10
                            ''得意先
                            If .mintFlag = 1 Then
                                intJ = intJ + 1
                                rowTitle = dtbTitle.NewRow

                                rowTitle.Item("POSY") = .mintPosY
                                rowTitle.Item("NAME") = Replace(.mstrName, "*", "")

                                rowTitle.Item("FROM") = gFrmプリント範囲.txt得意先From.Text
                                rowTitle.Item("To") = gFrmプリント範囲.txt得意先To.Text
                                rowTitle.Item("TOFLAG") = .mintToTxtFlag

                                dtbTitle.Rows.Add(rowTitle)
                            End If


                        Case 11
                            ''担当者
                            If .mintFlag = 1 Then
                                intJ = intJ + 1
                                rowTitle = dtbTitle.NewRow

                                rowTitle.Item("POSY") = .mintPosY
                                rowTitle.Item("NAME") = Replace(.mstrName, "*", "")

                                rowTitle.Item("FROM") = gFrmプリント範囲.txt担当者From.Text
                                rowTitle.Item("To") = gFrmプリント範囲.txt担当者To.Text
                                rowTitle.Item("TOFLAG") = .mintToTxtFlag

                                dtbTitle.Rows.Add(rowTitle)
                            End If

                        Case 12
                            ''クラス
                            If .mintFlag = 1 Then
                                intJ = intJ + 1
                                rowTitle = dtbTitle.NewRow

                                rowTitle.Item("POSY") = .mintPosY
                                rowTitle.Item("NAME") = Replace(.mstrName, "*", "")

                                rowTitle.Item("FROM") = gFrmプリント範囲.txtクラスFrom.Text
                                rowTitle.Item("To") = gFrmプリント範囲.txtクラスTo.Text
                                rowTitle.Item("TOFLAG") = .mintToTxtFlag

                                dtbTitle.Rows.Add(rowTitle)
                            End If

                        Case 13
                            ''委託区分
                            If .mintFlag = 1 Then
                                intJ = intJ + 1
                                rowTitle = dtbTitle.NewRow

                                rowTitle.Item("POSY") = .mintPosY
                                rowTitle.Item("NAME") = Replace(.mstrName, "*", "")

                                rowTitle.Item("FROM") = gFrmプリント範囲.txt委託From.Text
                                rowTitle.Item("To") = gFrmプリント範囲.txt委託To.Text
                                rowTitle.Item("TOFLAG") = .mintToTxtFlag

                                dtbTitle.Rows.Add(rowTitle)
                            End If

                        Case 14
                            ''ﾚﾎﾟｰﾄNo
                            If .mintFlag = 1 Then
                                intJ = intJ + 1
                                rowTitle = dtbTitle.NewRow

                                rowTitle.Item("POSY") = .mintPosY
                                rowTitle.Item("NAME") = Replace(.mstrName, "*", "")

                                rowTitle.Item("FROM") = gFrmプリント範囲.txtレポートFrom.Text
                                rowTitle.Item("To") = gFrmプリント範囲.txtレポートTo.Text
                                rowTitle.Item("TOFLAG") = .mintToTxtFlag

                                dtbTitle.Rows.Add(rowTitle)
                            End If

                        Case 15
                            ''ﾚｼﾞNo.
                            If .mintFlag = 1 Then
                                intJ = intJ + 1
                                rowTitle = dtbTitle.NewRow

                                rowTitle.Item("POSY") = .mintPosY
                                rowTitle.Item("NAME") = Replace(.mstrName, "*", "")

                                rowTitle.Item("FROM") = gFrmプリント範囲.txtレジFrom.Text
                                rowTitle.Item("To") = gFrmプリント範囲.txtレジTo.Text
                                rowTitle.Item("TOFLAG") = .mintToTxtFlag

                                dtbTitle.Rows.Add(rowTitle)
                            End If

                        Case 16
                            ''品番
                            If .mintFlag = 1 Then
                                intJ = intJ + 1
                                rowTitle = dtbTitle.NewRow

                                rowTitle.Item("POSY") = .mintPosY
                                rowTitle.Item("NAME") = Replace(.mstrName, "*", "")

                                rowTitle.Item("FROM") = gFrmプリント範囲.txt品番From.Text
                                rowTitle.Item("To") = gFrmプリント範囲.txt品番to.Text
                                rowTitle.Item("TOFLAG") = .mintToTxtFlag

                                dtbTitle.Rows.Add(rowTitle)
                            End If

                        Case 17
                            ''カラー
                            If .mintFlag = 1 Then
                                intJ = intJ + 1
                                rowTitle = dtbTitle.NewRow

                                rowTitle.Item("POSY") = .mintPosY
                                rowTitle.Item("NAME") = Replace(.mstrName, "*", "")

                                rowTitle.Item("FROM") = gFrmプリント範囲.txtカラーFrom.Text
                                rowTitle.Item("To") = gFrmプリント範囲.txtカラーTo.Text
                                rowTitle.Item("TOFLAG") = .mintToTxtFlag

                                dtbTitle.Rows.Add(rowTitle)
                            End If

                        Case 18
                            ''サイズ
                            If .mintFlag = 1 Then
                                intJ = intJ + 1
                                rowTitle = dtbTitle.NewRow

                                rowTitle.Item("POSY") = .mintPosY
                                rowTitle.Item("NAME") = Replace(.mstrName, "*", "")

                                rowTitle.Item("FROM") = gFrmプリント範囲.txtサイズFrom.Text
                                rowTitle.Item("To") = gFrmプリント範囲.txtサイズTo.Text
                                rowTitle.Item("TOFLAG") = .mintToTxtFlag

                                dtbTitle.Rows.Add(rowTitle)
                            End If

                        Case 19
                            ''季節
                            If .mintFlag = 1 Then
                                intJ = intJ + 1
                                rowTitle = dtbTitle.NewRow

                                rowTitle.Item("POSY") = .mintPosY
                                rowTitle.Item("NAME") = Replace(.mstrName, "*", "")

                                rowTitle.Item("FROM") = gFrmプリント範囲.txt季節From.Text
                                rowTitle.Item("To") = gFrmプリント範囲.txt季節To.Text
                                rowTitle.Item("TOFLAG") = .mintToTxtFlag

                                dtbTitle.Rows.Add(rowTitle)
                            End If
                            If .mintFlag = 10 Or .mintFlag = 11 Then
                                intJ = intJ + 1
                                rowTitle = dtbTitle.NewRow

                                rowTitle.Item("POSY") = .mintPosY
                                rowTitle.Item("NAME") = Replace(.mstrName, "*", "")

                                rowTitle.Item("FROM") = "自由選択"
                                rowTitle.Item("To") = ""
                                rowTitle.Item("TOFLAG") = 0
                                dtbTitle.Rows.Add(rowTitle)
                            End If

                        Case 20
                            ''年月日
                            If .mintFlag = 1 Then
                                intJ = intJ + 1
                                rowTitle = dtbTitle.NewRow

                                rowTitle.Item("POSY") = .mintPosY
                                rowTitle.Item("NAME") = Replace(.mstrName, "*", "")

                                rowTitle.Item("FROM") = gFrmプリント範囲.txt年月日From.Text
                                rowTitle.Item("To") = gFrmプリント範囲.txt年月日To.Text
                                rowTitle.Item("TOFLAG") = .mintToTxtFlag

                                dtbTitle.Rows.Add(rowTitle)
                            End If

                        Case 21
                            ''年月日(2)
                            If .mintFlag = 1 Then
                                intJ = intJ + 1
                                rowTitle = dtbTitle.NewRow

                                rowTitle.Item("POSY") = .mintPosY
                                rowTitle.Item("NAME") = Replace(.mstrName, "*", "")

                                rowTitle.Item("FROM") = gFrmプリント範囲.txt年月日２From.Text
                                rowTitle.Item("To") = gFrmプリント範囲.txt年月日２To.Text
                                rowTitle.Item("TOFLAG") = .mintToTxtFlag

                                dtbTitle.Rows.Add(rowTitle)
                            End If

                        Case 22
                            ''年月日(3)
                            If .mintFlag = 1 Then
                                intJ = intJ + 1
                                rowTitle = dtbTitle.NewRow

                                rowTitle.Item("POSY") = .mintPosY
                                rowTitle.Item("NAME") = Replace(.mstrName, "*", "")

                                rowTitle.Item("FROM") = gFrmプリント範囲.txt年月日３From.Text
                                rowTitle.Item("To") = gFrmプリント範囲.txt年月日３To.Text
                                rowTitle.Item("TOFLAG") = .mintToTxtFlag

                                dtbTitle.Rows.Add(rowTitle)
                            End If

                        Case 23
                            ''年月日(4)
                            If .mintFlag = 1 Then
                                intJ = intJ + 1
                                rowTitle = dtbTitle.NewRow

                                rowTitle.Item("POSY") = .mintPosY
                                rowTitle.Item("NAME") = Replace(.mstrName, "*", "")

                                rowTitle.Item("FROM") = gFrmプリント範囲.txt年月日４From.Text
                                rowTitle.Item("To") = gFrmプリント範囲.txt年月日４To.Text
                                rowTitle.Item("TOFLAG") = .mintToTxtFlag

                                dtbTitle.Rows.Add(rowTitle)
                            End If

                    End Select
                End With
            End With
        Next
    End Sub
    ''' <summary>
    ''' Maps sorted row i to label set i+1 (lbl1 to lbl10) and makes its name and From labels
    ''' visible; the から and To labels appear only when TOFLAG is 1. Rows beyond index 9 match no
    ''' Case and do not print, so at most ten conditions appear. The table is passed ByVal, but it
    ''' is a reference type, so the loop reads the caller's sorted table.
    ''' </summary>
    Private Sub Sub検索条件設定(ByVal dtbTitle As DataTable, ByVal intmax As Integer)
        Dim i As Integer
        Dim rowTitle As DataRow

        For i = 0 To intmax
            rowTitle = dtbTitle.Rows(i)
            Select Case i
                Case 0

                    ' TOFLAG is read with CInt, so each row needs a numeric value there; the
                    ' column default of 0 provides it for rows that never set it.
                    If CInt(rowTitle.Item("TOFLAG")) = 1 Then
                        Me.lbl1Kara.Visible = True
                        Me.lbl1To.Visible = True
                        Me.lbl1To.Text = rowTitle.Item("TO")
                    End If
                    Me.lbl1.Visible = True
                    Me.lbl1From.Visible = True
                    Me.lbl1.Text = rowTitle.Item("NAME")
                    Me.lbl1From.Text = rowTitle.Item("FROM")

                Case 1
                    If CInt(rowTitle.Item("TOFLAG")) = 1 Then
                        Me.lbl2Kara.Visible = True
                        Me.lbl2To.Visible = True
                        Me.lbl2To.Text = rowTitle.Item("TO")
                    End If
                    Me.lbl2.Visible = True
                    Me.lbl2From.Visible = True
                    Me.lbl2.Text = rowTitle.Item("NAME")
                    Me.lbl2From.Text = rowTitle.Item("FROM")

                Case 2
                    If CInt(rowTitle.Item("TOFLAG")) = 1 Then
                        Me.lbl3Kara.Visible = True
                        Me.lbl3To.Visible = True
                        Me.lbl3To.Text = rowTitle.Item("TO")
                    End If
                    Me.lbl3.Visible = True
                    Me.lbl3From.Visible = True
                    Me.lbl3.Text = rowTitle.Item("NAME")
                    Me.lbl3From.Text = rowTitle.Item("FROM")

                Case 3
                    If CInt(rowTitle.Item("TOFLAG")) = 1 Then
                        Me.lbl4Kara.Visible = True
                        Me.lbl4To.Visible = True
                        Me.lbl4To.Text = rowTitle.Item("TO")
                    End If
                    Me.lbl4.Visible = True
                    Me.lbl4From.Visible = True
                    Me.lbl4.Text = rowTitle.Item("NAME")
                    Me.lbl4From.Text = rowTitle.Item("FROM")

                Case 4
                    If CInt(rowTitle.Item("TOFLAG")) = 1 Then
                        Me.lbl5Kara.Visible = True
                        Me.lbl5To.Visible = True
                        Me.lbl5To.Text = rowTitle.Item("TO")
                    End If
                    Me.lbl5.Visible = True
                    Me.lbl5From.Visible = True
                    Me.lbl5.Text = rowTitle.Item("NAME")
                    Me.lbl5From.Text = rowTitle.Item("FROM")

                Case 5
                    If CInt(rowTitle.Item("TOFLAG")) = 1 Then
                        Me.lbl6Kara.Visible = True
                        Me.lbl6To.Visible = True
                        Me.lbl6To.Text = rowTitle.Item("TO")
                    End If
                    Me.lbl6.Visible = True
                    Me.lbl6From.Visible = True
                    Me.lbl6.Text = rowTitle.Item("NAME")
                    Me.lbl6From.Text = rowTitle.Item("FROM")

                Case 6
                    If CInt(rowTitle.Item("TOFLAG")) = 1 Then
                        Me.lbl7Kara.Visible = True
                        Me.lbl7To.Visible = True
                        Me.lbl7To.Text = rowTitle.Item("TO")
                    End If
                    Me.lbl7.Visible = True
                    Me.lbl7From.Visible = True
                    Me.lbl7.Text = rowTitle.Item("NAME")
                    Me.lbl7From.Text = rowTitle.Item("FROM")

                Case 7
                    If CInt(rowTitle.Item("TOFLAG")) = 1 Then
                        Me.lbl8Kara.Visible = True
                        Me.lbl8To.Visible = True
                        Me.lbl8To.Text = rowTitle.Item("TO")
                    End If
                    Me.lbl8.Visible = True
                    Me.lbl8From.Visible = True
                    Me.lbl8.Text = rowTitle.Item("NAME")
                    Me.lbl8From.Text = rowTitle.Item("FROM")

                Case 8
                    If CInt(rowTitle.Item("TOFLAG")) = 1 Then
                        Me.lbl9Kara.Visible = True
                        Me.lbl9To.Visible = True
                        Me.lbl9To.Text = rowTitle.Item("TO")
                    End If
                    Me.lbl9.Visible = True
                    Me.lbl9From.Visible = True
                    Me.lbl9.Text = rowTitle.Item("NAME")
                    Me.lbl9From.Text = rowTitle.Item("FROM")

                Case 9
                    If CInt(rowTitle.Item("TOFLAG")) = 1 Then
                        Me.lbl10Kara.Visible = True
                        Me.lbl10To.Visible = True
                        Me.lbl10To.Text = rowTitle.Item("TO")
                    End If
                    Me.lbl10.Visible = True
                    Me.lbl10From.Visible = True
                    Me.lbl10.Text = rowTitle.Item("NAME")
                    Me.lbl10From.Text = rowTitle.Item("FROM")

            End Select
        Next
    End Sub


End Class
