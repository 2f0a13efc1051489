<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's start on the sample input (src/MT2442.xml), changed where a test says, and
''' reads the report it prints. Sample details: 0-3 store 1, 4-5 store 2, 6-11 store 99999.
''' </summary>
Public Class RptMT2442_OutTests

    ''' <summary>
    ''' Loads the sample beside the test assembly, lets the caller edit its root, saves it to a
    ''' temporary file and runs Main on it. Only standard output is captured: Main writes the whole
    ''' document there with Console.Write, while anything sent to standard error stays out of the
    ''' result.
    ''' </summary>
    Private Shared Function fncRun(Optional ByVal subEdit As Action(Of XElement) = Nothing) As String
        Dim xmlInput = XDocument.Load(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MT2442.xml"))
        ' Edits change the XML before it is saved. An element set here therefore replaces the
        ' schema default that gSub入力読込 would otherwise put into a missing column.
        If subEdit IsNot Nothing Then subEdit(xmlInput.Root)
        ' GetTempFileName creates an empty file. Save overwrites it, and the Finally block deletes
        ' it whether Main succeeds or throws.
        Dim strFile = IO.Path.GetTempFileName()
        xmlInput.Save(strFile)
        Dim wrtOut As New IO.StringWriter
        ' Console.SetOut swaps a process-wide writer, which is why the assembly attribute turns
        ' off parallel tests. The previous writer is kept so Finally can restore it even when Main
        ' throws.
        Dim wrtConsole = Console.Out
        Console.SetOut(wrtOut)
        Try
            ' Main reads only args(0), so the path is passed as the array's single element.
            modMT2442.Main({strFile})
        Finally
            Console.SetOut(wrtConsole)
            IO.File.Delete(strFile)
        End Try
        ' The text holds the "[Page n]" markers, one line per printed section and the
        ' "[Bookmarks]" block, in the order ActiveReport.Run builds them.
        Return wrtOut.ToString()
    End Function

    ''' <summary>
    ''' subSet counts only elements named strTable, from zero. SetElementValue adds the child
    ''' element when it is absent, and ElementAt throws when there are fewer rows than intRow + 1.
    ''' </summary>
    Private Shared Sub subSet(ByVal xmlRoot As XElement, ByVal strTable As String, ByVal intRow As Integer, ByVal strColumn As String, ByVal objValue As Object)
        xmlRoot.Elements(strTable).ElementAt(intRow).SetElementValue(strColumn, objValue)
    End Sub

    ''' <summary>The printed lines of one section, in print order.</summary>
    Private Shared Function fncLines(ByVal strText As String, ByVal strSection As String) As String()
        ' Splitting on both CR and LF with empty entries removed copes with AppendLine's line
        ' ends. Matching the bare name, or the name followed by a space, stops a section from also
        ' matching another whose name begins with it.
        Return strText.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).
            Where(Function(l) l = strSection OrElse l.StartsWith(strSection & " ")).ToArray()
    End Function

    ''' <summary>The text of a control in a printed line; Nothing when it is not printed.</summary>
    Private Shared Function fncCtl(ByVal strLine As String, ByVal strName As String) As String
        ' subPrint writes each control as " Name=Text" and the section's shading as "
        ' BackColor=ColorName", so both are read the same way. The match stops at whitespace, so a
        ' text containing spaces returns only its first word. A control that is hidden or has
        ' empty text is not printed and gives Nothing.
        Dim m = Text.RegularExpressions.Regex.Match(strLine, " " & strName & "=(\S*)")
        Return If(m.Success, m.Groups(1).Value, Nothing)
    End Function

    <Fact>
    Public Sub Start_PrintsHeaderDetailAndTotalsOfTheSample()
        Dim strText = fncRun()
        ' subClosePage prints one page header for each page, so 6 headers mean 6 pages.
        Assert.Equal(6, fncLines(strText, "PageHeader").Length)
        Assert.Equal(12, fncLines(strText, "Detail").Length)
        Assert.Equal(3, fncLines(strText, "GrpFTENPO").Length)
        ' The lines after "[Bookmarks]" are counted and 1 is taken off for the marker line itself.
        ' Detail.AddBookmark ignores repeated labels, so 7 labels can come from 12 details.
        Assert.Equal(7, strText.Substring(strText.IndexOf("[Bookmarks]")).Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Length - 1)
    End Sub

    <Fact>
    Public Sub Detail_DerivesFiguresNamesShadingAndBookmark()
        Dim strText = fncRun()
        Dim strDetails = fncLines(strText, "Detail")
        Dim strLine = strDetails(0)
        Assert.Equal("7,600", fncCtl(strLine, "txtURIALL_UKEI"))
        Assert.Equal("400", fncCtl(strLine, "txtURIALL_NEBI"))
        Assert.Equal("6", fncCtl(strLine, "txtNYU_KOSU"))
        Assert.Equal("3,600", fncCtl(strLine, "txtNYU_DKEI"))
        Assert.Equal("80.00%", fncCtl(strLine, "txtTASSEI"))
        Assert.Equal("2,800", fncCtl(strLine, "txtSORI"))
        Assert.Equal("36.84%", fncCtl(strLine, "txtSORIRITU"))
        Assert.Equal("0.84", fncCtl(strLine, "txtKAITEN"))
        Assert.Equal("S", fncCtl(strLine, "lblSUB2_NM"))

        ' On each page the page header is bound when that page closes, so the first header carries
        ' the names of the records on page 1.
        Dim strHeader = fncLines(strText, "PageHeader")(0)
        Assert.Equal("本店", fncCtl(strHeader, "lblHH_TENPO_NM"))
        Assert.Equal("山田商事", fncCtl(strHeader, "lblHH_MAKER_NM"))
        Assert.Equal("ポロシャツ", fncCtl(fncLines(strText, "GrpHHINBAN")(0), "txtHINBAN_NM"))

        ' White, shaded, shaded again after the SUB1 footer, white after the store footer.
        Assert.Null(fncCtl(strDetails(0), "BackColor"))
        ' subPrint adds BackColor only when the colour is not White, so a Null result stands for a
        ' white line.
        Assert.Equal("WhiteSmoke", fncCtl(strDetails(1), "BackColor"))
        Assert.Equal("WhiteSmoke", fncCtl(strDetails(2), "BackColor"))
        Assert.Null(fncCtl(strDetails(4), "BackColor"))

        ' Assert.Single checks that exactly one line equals this bookmark: a label repeated by
        ' several detail rows is kept once.
        Assert.Single(strText.Split({vbLf}, StringSplitOptions.None), "(店舗：1)本店\(メーカー：10)山田商事\(品番：A001)")
    End Sub

    <Fact>
    Public Sub GroupTotals_EachFooterTotalsItsOwnGroup()
        Dim strText = fncRun()
        Dim strSub = fncLines(strText, "GrpFSUB1")(0)
        Assert.Equal("6,600", fncCtl(strSub, "txtSUB_URIALL_DKEI"))
        Assert.Equal("4,000", fncCtl(strSub, "txtSUB_SORI"))
        Assert.Equal("37.74%", fncCtl(strSub, "txtSUB_SORIRITU"))
        Assert.Equal("0.68", fncCtl(strSub, "txtKAITEN_S"))

        Dim strHinban = fncLines(strText, "GrpFHINBAN")(0)
        Assert.Equal("7,800", fncCtl(strHinban, "txtHINBAN_URIALL_DKEI"))
        Assert.Equal("37.10%", fncCtl(strHinban, "txtHINBAN_SORIRITU"))
        Assert.Equal("0.69", fncCtl(strHinban, "txtKAITEN_H"))

        ' Store 99999, maker 10: items A001 and A002.
        Dim strMaker = fncLines(strText, "GrpFMAKER")(4)
        Assert.Equal("11,000", fncCtl(strMaker, "txtDBNRI_URIALL_DKEI"))
        Assert.Equal("7,400", fncCtl(strMaker, "txtDBNRI_SORI"))
        Assert.Equal("40.22%", fncCtl(strMaker, "txtDBNRI_SORIRITU"))
        Assert.Equal("0.73", fncCtl(strMaker, "txtKAITEN_M"))

        Dim strTenpo = fncLines(strText, "GrpFTENPO")(1)
        Assert.Equal("3,200", fncCtl(strTenpo, "txtTENPO_URIALL_DKEI"))
        Assert.Equal("2,800", fncCtl(strTenpo, "txtTENPO_SORI"))
        Assert.Equal("46.67%", fncCtl(strTenpo, "txtTENPO_SORIRITU"))
        ' TextBox25 is read from the second store footer, the one for store 2.
        Assert.Equal("3", fncCtl(strTenpo, "TextBox25"))
    End Sub

    <Fact>
    Public Sub Breakdown_SetsSubLevelsHeadingsAndHiddenCodes()
        ' Each fncRun call reads the file again and sets every SETTING global afresh, so a change
        ' here does not carry into the next run.
        Dim strText = fncRun(Sub(x) subSet(x, "SETTING", 0, "RBN1", 1))
        Assert.Equal("赤", fncCtl(fncLines(strText, "Detail")(0), "lblSUB2_NM"))
        Assert.Equal("1", fncCtl(fncLines(strText, "Detail")(0), "lblSUB2_CD"))
        ' Nothing means lblH42 was hidden or left empty; with breakdown 1 there is only one sub
        ' level.
        Assert.Null(fncCtl(fncLines(strText, "PageHeader")(0), "lblH42"))
        Assert.Equal("カラー", fncCtl(fncLines(strText, "PageHeader")(0), "lblH43"))
        Assert.Empty(fncLines(strText, "GrpFSUB1"))

        strText = fncRun(Sub(x) subSet(x, "SETTING", 0, "RBN1", 2))
        Assert.Equal("S", fncCtl(fncLines(strText, "Detail")(0), "lblSUB2_NM"))
        Assert.Equal("サイズ", fncCtl(fncLines(strText, "PageHeader")(0), "lblH43"))
        Assert.Empty(fncLines(strText, "GrpFSUB1"))

        strText = fncRun(Sub(x) subSet(x, "SETTING", 0, "RBN1", 4))
        Assert.Equal("赤", fncCtl(fncLines(strText, "Detail")(0), "lblSUB2_NM"))
        Assert.Equal("M", fncCtl(fncLines(strText, "GrpFSUB1")(0), "lblSUB1_NM"))
        Assert.Equal("サイズ", fncCtl(fncLines(strText, "PageHeader")(0), "lblH42"))

        ' SIZE_TYPE 1 hides the size code column. Here that column is the detail's code in the
        ' default colour-then-size breakdown and the SUB1 footer's code with size first.
        strText = fncRun(Sub(x) subSet(x, "SETTING", 0, "SIZE_TYPE", 1))
        Assert.Null(fncCtl(fncLines(strText, "Detail")(0), "lblSUB2_CD"))
        Assert.Equal("1", fncCtl(fncLines(strText, "GrpFSUB1")(0), "lblSUB1_CD"))

        strText = fncRun(Sub(x)
                             subSet(x, "SETTING", 0, "RBN1", 1)
                             subSet(x, "SETTING", 0, "COLOR_TYPE", 1)
                         End Sub)
        Assert.Null(fncCtl(fncLines(strText, "Detail")(0), "lblSUB2_CD"))
    End Sub

    <Fact>
    Public Sub TurnoverBasis_PicksItsColumnsAndHeadingSuffix()
        ' Opening stock 20 pieces makes the quantity turnover differ from the cost one.
        Dim strText = fncRun(Sub(x) subSet(x, "MAIN", 0, "SZAI_TA_KOSU", 20))
        Assert.Equal("0.84", fncCtl(fncLines(strText, "Detail")(0), "txtKAITEN"))
        Assert.Equal("回転数(売)", fncCtl(fncLines(strText, "PageHeader")(0), "lblH23"))

        strText = fncRun(Sub(x)
                             subSet(x, "MAIN", 0, "SZAI_TA_KOSU", 20)
                             subSet(x, "SETTING", 0, "RBN3", 2)
                         End Sub)
        Assert.Equal("0.89", fncCtl(fncLines(strText, "Detail")(0), "txtKAITEN"))
        Assert.Equal("回転数(原)", fncCtl(fncLines(strText, "PageHeader")(0), "lblH23"))

        strText = fncRun(Sub(x)
                             subSet(x, "MAIN", 0, "SZAI_TA_KOSU", 20)
                             subSet(x, "SETTING", 0, "RBN3", 3)
                             ' NM19 is a heading in header row 0; the assertion shows the basis
                             ' suffix is appended to whatever text this gives it.
                             subSet(x, "HEADER", 0, "NM19", "回転率")
                         End Sub)
        Assert.Equal("0.57", fncCtl(fncLines(strText, "Detail")(0), "txtKAITEN"))
        Assert.Equal("回転率(数)", fncCtl(fncLines(strText, "PageHeader")(0), "lblH23"))
    End Sub

    <Fact>
    Public Sub Header_PrintsTitlePeriodIdsAndPageNumbers()
        Dim strHeaders = fncLines(fncRun(), "PageHeader")
        Assert.Contains("txtHead=店舗別メーカー別品番別 在庫・売上表（年次） ", strHeaders(0))
        Assert.Equal("MT2442", fncCtl(strHeaders(0), "txtPGMID"))
        Assert.Equal("1.0.0.0", fncCtl(strHeaders(0), "txtVer"))
        Assert.Equal("12", fncCtl(strHeaders(0), "txtSEQ"))
        ' txtTotalPage shows 6 on page 2, which works because Run replaces the page-total mark
        ' only after the last page is closed.
        Assert.Equal({"2", "6", "/"}, {fncCtl(strHeaders(1), "txtPage"), fncCtl(strHeaders(1), "txtTotalPage"), fncCtl(strHeaders(1), "Label5")})

        strHeaders = fncLines(fncRun(Sub(x)
                                         subSet(x, "SETTING", 0, "RBN2", 3)
                                         subSet(x, "SETTING", 0, "TOTALPAGE", 1)
                                     End Sub), "PageHeader")
        Assert.Contains("在庫・売上表（月次） ", strHeaders(0))
        ' With TOTALPAGE 1 only the running number prints: the page-of-total controls come back as
        ' Nothing.
        Assert.Equal({Nothing, "2", Nothing}, {fncCtl(strHeaders(1), "txtPage"), fncCtl(strHeaders(1), "txtTotalPage"), fncCtl(strHeaders(1), "Label5")})

        Assert.Contains("在庫・売上表（期間指定） ", fncRun(Sub(x) subSet(x, "SETTING", 0, "RBN2", 6)))
    End Sub

    <Fact>
    Public Sub PrintConditions_ShowActiveItemsByPositionAndOptionCaptions()
        Dim strHeader = fncLines(fncRun(), "PageHeader")(0)
        Assert.Equal({"年月", "2026/04", "～", "2027/03"}, {fncCtl(strHeader, "lbl1"), fncCtl(strHeader, "lbl1From"), fncCtl(strHeader, "lbl1Kara"), fncCtl(strHeader, "lbl1To")})
        Assert.Equal({"メーカー", "店舗", "季節", "品番"}, {fncCtl(strHeader, "lbl2"), fncCtl(strHeader, "lbl3"), fncCtl(strHeader, "lbl4"), fncCtl(strHeader, "lbl5")})
        Assert.Equal("自由選択", fncCtl(strHeader, "lbl4From"))
        Assert.Equal({"A001", Nothing}, {fncCtl(strHeader, "lbl5From"), fncCtl(strHeader, "lbl5To")})
        Assert.Contains(" lbl11=期間区分  年次 ", strHeader)
        Assert.Contains(" lbl12=集計区分  カラー→サイズ ", strHeader)
        Assert.Contains(" lbl13=回転数区分  売価 ", strHeader)

        ' One store processed: the store item prints without its To part, even when not chosen.
        strHeader = fncLines(fncRun(Sub(x)
                                        ' TENPO 1 makes a single store the processed store, not
                                        ' 99999.
                                        subSet(x, "SETTING", 0, "TENPO", 1)
                                        subSet(x, "KOMOKU", 0, "FLAG", 0)
                                    End Sub), "PageHeader")(0)
        Assert.Equal({"店舗", "1", Nothing}, {fncCtl(strHeader, "lbl3"), fncCtl(strHeader, "lbl3From"), fncCtl(strHeader, "lbl3To")})

        strHeader = fncLines(fncRun(Sub(x) subSet(x, "KOMOKU", 0, "FLAG", 11)), "PageHeader")(0)
        Assert.Equal({"店舗", "自由選択"}, {fncCtl(strHeader, "lbl3"), fncCtl(strHeader, "lbl3From")})

        ' Eleven items: the ten first by position print, the eleventh does not.
        strHeader = fncLines(fncRun(Sub(x)
                                        For Each intNo In {4, 5, 6, 7, 9, 10}
                                            ' The added rows leave out TOFLAG, FROM and TO, which
                                            ' gSub入力読込 fills from the schema defaults. They follow
                                            ' the sample's KOMOKU rows in document order, and that
                                            ' order is what subSet's index counts.
                                            x.Add(New XElement("KOMOKU", New XElement("NO", intNo), New XElement("FLAG", 1), New XElement("POSY", 10 + intNo), New XElement("NAME", "条件" & intNo)))
                                        Next
                                        ' Position 99 puts this item last, so it is the one beyond
                                        ' the ten that print.
                                        subSet(x, "KOMOKU", 3, "POSY", 99)
                                        subSet(x, "KOMOKU", 3, "NAME", "最後")
                                        subSet(x, "KOMOKU", 4, "FLAG", 1)
                                    End Sub), "PageHeader")(0)
        Assert.Equal("条件10", fncCtl(strHeader, "lbl10"))
        Assert.DoesNotContain("最後", strHeader)
    End Sub

    <Fact>
    Public Sub Rules_BlankRatiosAchievementTotalStoreNameAndEmptyInput()
        Dim strText = fncRun(Sub(x)
                                 ' Each zero makes one figure's ratio blank while leaving the
                                 ' other figures to print.
                                 subSet(x, "MAIN", 0, "EZAI_TY_DKEI", 0)
                                 subSet(x, "MAIN", 1, "SZAI_TA_UKEI", 0)
                                 subSet(x, "MAIN", 1, "EZAI_TY_UKEI", 0)
                             End Sub)
        Dim strDetails = fncLines(strText, "Detail")
        ' No sales: profit 0, margin and turnover blank.
        Assert.Equal({"0", Nothing, Nothing}, {fncCtl(strDetails(5), "txtSORI"), fncCtl(strDetails(5), "txtSORIRITU"), fncCtl(strDetails(5), "txtKAITEN")})
        Assert.Null(fncCtl(fncLines(strText, "GrpFSUB1")(4), "txtKAITEN_S"))
        ' No stock at price: sales stay, turnover blank.
        Assert.Equal({"40.00%", Nothing}, {fncCtl(strDetails(1), "txtSORIRITU"), fncCtl(strDetails(1), "txtKAITEN")})
        ' Achievement blank with closing stock 0 and with budget 0.
        Assert.Null(fncCtl(strDetails(0), "txtTASSEI"))
        Assert.Null(fncCtl(strDetails(2), "txtTASSEI"))
        ' Page 5's header belongs to store 99999, the all-stores total.
        Assert.Equal("店舗合計", fncCtl(fncLines(strText, "PageHeader")(4), "lblHH_TENPO_NM"))

        ' With every MAIN element removed, Run still closes its one starting page, so a single
        ' page header and no details print.
        strText = fncRun(Sub(x) x.Elements("MAIN").Remove())
        Assert.Empty(fncLines(strText, "Detail"))
        Assert.Single(fncLines(strText, "PageHeader"))
    End Sub
End Class
