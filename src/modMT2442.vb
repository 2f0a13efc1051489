''' <summary>
''' Program start and the globals that RptMT2442_Out reads. Sub Main sets them all from one input
''' file (schema MT2442.xsd), runs the report and writes its text to standard output.
''' </summary>
Public Module modMT2442

    ''' <summary>Option group of the print-condition header: group box name and its 8 option captions.</summary>
    Public Structure udtラジオボックス項目
        Public mintFlag As Integer
        Public mstrGbxNm As String
        Public mstrchkNm1 As String
        Public mstrchkNm2 As String
        Public mstrchkNm3 As String
        Public mstrchkNm4 As String
        Public mstrchkNm5 As String
        Public mstrchkNm6 As String
        Public mstrchkNm7 As String
        Public mstrchkNm8 As String
    End Structure

    ''' <summary>Column headings of the report: row 1 the figure columns, row 2 the key columns.</summary>
    Public Structure udt帳票ヘッダー項目
        Public mstrHeaderNm1 As String
        Public mstrHeaderNm3 As String
        Public mstrHeaderNm4 As String
        Public mstrHeaderNm5 As String
        Public mstrHeaderNm6 As String
        Public mstrHeaderNm7 As String
        Public mstrHeaderNm8 As String
        Public mstrHeaderNm9 As String
        Public mstrHeaderNm10 As String
        Public mstrHeaderNm11 As String
        Public mstrHeaderNm12 As String
        Public mstrHeaderNm13 As String
        Public mstrHeaderNm14 As String
        Public mstrHeaderNm15 As String
        Public mstrHeaderNm16 As String
        Public mstrHeaderNm17 As String
        Public mstrHeaderNm18 As String
        Public mstrHeaderNm19 As String
    End Structure

    ''' <summary>Print sequence number of this output.</summary>
    Public Class clsCommDB
        Public mintPrintSEQ_999 As Integer
    End Class

    ''' <summary>Progress of the rows fetched: (0) the row count, (1) the rows done, shown on standard error.</summary>
    Public Class cntFP
        Public mcntFPintPbar(1) As Integer

        Public Sub cntsubFP_Disp(ByVal intStep As Integer)
            Console.Error.WriteLine("{0} / {1}", mcntFPintPbar(1), mcntFPintPbar(0))
        End Sub
    End Class

    ''' <summary>Rows to print, in store, maker, item number and SUB1 order; one row a color/size line.</summary>
    Public gdtbMain As DataTable
    ''' <summary>Breakdown: 1 color, 2 size, 3 color then size, 4 size then color.</summary>
    Public gintRbn1_Type As Integer
    ''' <summary>Period: 3 monthly, 5 yearly, 6 date range.</summary>
    Public gintRbn2_Type As Integer
    ''' <summary>Turnover basis: 1 selling price, 2 cost, 3 quantity.</summary>
    Public gintRbn3_Type As Integer
    ''' <summary>1 prints the running page number alone, else "N / M".</summary>
    Public gintIniTotalPage As Integer
    ''' <summary>Store processed; 99999 is all stores.</summary>
    Public gintIni処理店舗 As Integer
    ''' <summary>1 hides the color code column.</summary>
    Public gintCOLOR_Type As Integer
    ''' <summary>1 hides the size code column.</summary>
    Public gintSIZE_Type As Integer
    Public gHeaderTitle As String
    Public gstrPGMID As String = "MT2442"
    Public gstrVER As String = GetType(modMT2442).Assembly.GetName().Version.ToString()
    Public gobjCommDB As New clsCommDB
    Public gcntFP As New cntFP
    Public gFrmプリント範囲 As Frmプリント範囲
    Public gudtラジオボックス項目Data(3) As udtラジオボックス項目
    Public gudt帳票ヘッダー項目Data(2) As udt帳票ヘッダー項目

    ''' <summary>The input file: settings, conditions, masters and gdtbMain.</summary>
    Private mdsInput As DataSet

    Public Sub Main(ByVal args() As String)
        Call gSub入力読込(args(0))

        ' gdtbMain is complete here: the report counts its rows when it is created.
        Dim rpt As New RptMT2442_Out
        rpt.Run()
        Console.Write(rpt.DocumentText)
    End Sub

    ''' <summary>
    ''' Reads the input file against the schema and sets every global the report reads.
    ''' </summary>
    Public Sub gSub入力読込(ByVal strFile As String)
        Dim row As DataRow
        Dim i As Integer

        mdsInput = New DataSet
        Using stmSchema = GetType(modMT2442).Assembly.GetManifestResourceStream("MT2442.MT2442.xsd")
            mdsInput.ReadXmlSchema(stmSchema)
        End Using
        mdsInput.ReadXml(strFile)
        ' An element left out of the file takes its column's default from the schema.
        For Each dtb As DataTable In mdsInput.Tables
            For Each row In dtb.Rows
                For Each col As DataColumn In dtb.Columns
                    If row.IsNull(col) Then row(col) = col.DefaultValue
                Next
            Next
        Next

        row = mdsInput.Tables("SETTING").Rows(0)
        gHeaderTitle = row("TITLE").ToString
        gobjCommDB.mintPrintSEQ_999 = CInt(row("SEQ"))
        gintRbn1_Type = CInt(row("RBN1"))
        gintRbn2_Type = CInt(row("RBN2"))
        gintRbn3_Type = CInt(row("RBN3"))
        gintIniTotalPage = CInt(row("TOTALPAGE"))
        gintIni処理店舗 = CInt(row("TENPO"))
        gintCOLOR_Type = CInt(row("COLOR_TYPE"))
        gintSIZE_Type = CInt(row("SIZE_TYPE"))

        gFrmプリント範囲 = New Frmプリント範囲
        With gFrmプリント範囲
            ' The From and To boxes of items 1 to 23, in item order.
            Dim txtFrom() As TextBox = {Nothing, .txt店舗From, .txt年月From, .txt日付From, .txt大分類From, .txt分類From, .txt部門From,
                .txt仕入先From, .txtメーカーFrom, .txt商品From, .txt得意先From, .txt担当者From, .txtクラスFrom, .txt委託From, .txtレポートFrom,
                .txtレジFrom, .txt品番From, .txtカラーFrom, .txtサイズFrom, .txt季節From, .txt年月日From, .txt年月日２From, .txt年月日３From, .txt年月日４From}
            Dim txtTo() As TextBox = {Nothing, .txt店舗To, .txt年月To, .txt日付To, .txt大分類To, .txt分類To, .txt部門To,
                .txt仕入先To, .txtメーカーTo, .txt商品To, .txt得意先To, .txt担当者To, .txtクラスTo, .txt委託To, .txtレポートTo,
                .txtレジTo, .txt品番To, .txtカラーTo, .txtサイズTo, .txt季節To, .txt年月日To, .txt年月日２To, .txt年月日３To, .txt年月日４To}
            For Each row In mdsInput.Tables("KOMOKU").Rows
                i = CInt(row("NO"))
                .gudt項目Data(i).mintFlag = CInt(row("FLAG"))
                .gudt項目Data(i).mintPosY = CInt(row("POSY"))
                .gudt項目Data(i).mstrName = row("NAME").ToString
                .gudt項目Data(i).mintToTxtFlag = CInt(row("TOFLAG"))
                txtFrom(i).Text = row("FROM").ToString
                txtTo(i).Text = row("TO").ToString
            Next
            ' The year-month label shows only while item 2 is chosen, the date's To box only
            ' while item 3 has a To part.
            .lbl年月.Visible = (.gudt項目Data(2).mintFlag = 1)
            .txt日付To.Visible = (.gudt項目Data(3).mintToTxtFlag = 1)
        End With

        For Each row In mdsInput.Tables("RADIO").Rows
            With gudtラジオボックス項目Data(CInt(row("NO")))
                .mintFlag = CInt(row("FLAG"))
                .mstrGbxNm = row("GBXNM").ToString
                .mstrchkNm1 = row("CHKNM1").ToString
                .mstrchkNm2 = row("CHKNM2").ToString
                .mstrchkNm3 = row("CHKNM3").ToString
                .mstrchkNm4 = row("CHKNM4").ToString
                .mstrchkNm5 = row("CHKNM5").ToString
                .mstrchkNm6 = row("CHKNM6").ToString
                .mstrchkNm7 = row("CHKNM7").ToString
                .mstrchkNm8 = row("CHKNM8").ToString
            End With
        Next

        For Each row In mdsInput.Tables("HEADER").Rows
            With gudt帳票ヘッダー項目Data(CInt(row("NO")))
                .mstrHeaderNm1 = row("NM1").ToString
                .mstrHeaderNm3 = row("NM3").ToString
                .mstrHeaderNm4 = row("NM4").ToString
                .mstrHeaderNm5 = row("NM5").ToString
                .mstrHeaderNm6 = row("NM6").ToString
                .mstrHeaderNm7 = row("NM7").ToString
                .mstrHeaderNm8 = row("NM8").ToString
                .mstrHeaderNm9 = row("NM9").ToString
                .mstrHeaderNm10 = row("NM10").ToString
                .mstrHeaderNm11 = row("NM11").ToString
                .mstrHeaderNm12 = row("NM12").ToString
                .mstrHeaderNm13 = row("NM13").ToString
                .mstrHeaderNm14 = row("NM14").ToString
                .mstrHeaderNm15 = row("NM15").ToString
                .mstrHeaderNm16 = row("NM16").ToString
                .mstrHeaderNm17 = row("NM17").ToString
                .mstrHeaderNm18 = row("NM18").ToString
                .mstrHeaderNm19 = row("NM19").ToString
            End With
        Next

        gdtbMain = mdsInput.Tables("MAIN")
    End Sub

    Public Function gFnc店舗名称取得(ByVal intTenpo As Integer) As String
        Return fnc名称取得("TENPO_M", intTenpo)
    End Function

    Public Function gFncメーカー名称取得(ByVal intMaker As Integer) As String
        Return fnc名称取得("MAKER_M", intMaker)
    End Function

    Public Function gFnc品番名称取得(ByVal intMaker As Integer, ByVal strHinban As String) As String
        Return fnc名称取得("HINBAN_M", intMaker, strHinban)
    End Function

    ''' <summary>The name in a master found by its key; blank when the master has no such row.</summary>
    Private Function fnc名称取得(ByVal strTable As String, ByVal ParamArray objKey() As Object) As String
        Dim row As DataRow = mdsInput.Tables(strTable).Rows.Find(objKey)
        If row Is Nothing Then
            Return ""
        End If
        Return CStr(row("NM"))
    End Function
End Module
