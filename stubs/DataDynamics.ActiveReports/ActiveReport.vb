' STAND-IN for the DataDynamics ActiveReports engine, which no package registry here serves.
' It is no renderer: it loads the plain XML layout (.rpx), raises the report's data and Format
' events, groups, sums and pages the records, and prints the document as text (DocumentText).
' It holds only the members that RptMT2442_Out and its start call.

Public Enum SummaryRunning
    None
    All
End Enum

''' <summary>A control of a section. SummaryType "Sum" totals DataField over the group; "PageCount" numbers pages.</summary>
Public Class ReportControl
    Public Property Name As String = ""
    Public Property Text As String = ""
    Public Property Visible As Boolean = True
    Public Property Left As Single
    Public Property DataField As String = ""
End Class

Public Class Label
    Inherits ReportControl
End Class

Public Class Line
    Inherits ReportControl
End Class

Public Class TextBox
    Inherits ReportControl
    Public Property SummaryType As String = ""
    Public Property OutputFormat As String = ""
    Public Property SummaryRunning As SummaryRunning
End Class

Public Class Section
    Public Property Name As String = ""
    Public Property Visible As Boolean = True
    Public Property BackColor As Color = Color.White
    Public ReadOnly Property Controls As New List(Of ReportControl)
    Public Event Format As EventHandler

    Friend Sub OnFormat()
        RaiseEvent Format(Me, EventArgs.Empty)
    End Sub
End Class

Public Class PageHeader
    Inherits Section
End Class

Public Class PageFooter
    Inherits Section
End Class

Public Class GroupHeader
    Inherits Section
    Public Property DataField As String = ""
    Public Property NewPage As Boolean
End Class

Public Class GroupFooter
    Inherits Section
End Class

Public Class Detail
    Inherits Section
    Friend ReadOnly Bookmarks As New List(Of String)

    Public Sub AddBookmark(ByVal strLabel As String)
        If Not Bookmarks.Contains(strLabel) Then Bookmarks.Add(strLabel)
    End Sub
End Class

Public Class Field
    Public Property Name As String
    Public Property Value As Object
End Class

Public Class FieldCollection
    Inherits KeyedCollection(Of String, Field)

    Public Overloads Function Add(ByVal strName As String) As Field
        Dim fld As New Field With {.Name = strName}
        MyBase.Add(fld)
        Return fld
    End Function

    Protected Overrides Function GetKeyForItem(ByVal item As Field) As String
        Return item.Name
    End Function
End Class

Public Class SectionCollection
    Inherits KeyedCollection(Of String, Section)

    Protected Overrides Function GetKeyForItem(ByVal item As Section) As String
        Return item.Name
    End Function
End Class

Public Class ActiveReport
    Public Class FetchEventArgs
        Inherits EventArgs
        Public Property EOF As Boolean
    End Class

    ''' <summary>Stands for the page total in a page's lines until the last page is closed.</summary>
    Private Const PAGE_TOTAL As Char = ChrW(1)

    Public Event DataInitialize As EventHandler
    Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)

    Public ReadOnly Property Sections As New SectionCollection
    Public ReadOnly Property Fields As New FieldCollection
    ''' <summary>The printed document: a line that marks each page, a line for each printed section, then the bookmarks.</summary>
    Public ReadOnly Property DocumentText As String = ""

    Private ReadOnly mlstPages As New List(Of List(Of String))
    Private ReadOnly mdicSum As New Dictionary(Of TextBox, Decimal)

    ''' <summary>Reads the layout: one element for each section, named by its type, holding its controls.</summary>
    Public Sub LoadLayout(ByVal objType As Type, ByVal strName As String)
        Dim xmlLayout As New XmlDocument
        Using stm = objType.Assembly.GetManifestResourceStream(strName)
            xmlLayout.Load(stm)
        End Using
        For Each xmlSection As XmlElement In xmlLayout.DocumentElement.SelectNodes("*")
            Dim sec = CType(fncCreate(xmlSection), Section)
            For Each xmlControl As XmlElement In xmlSection.SelectNodes("*")
                sec.Controls.Add(CType(fncCreate(xmlControl), ReportControl))
            Next
            Sections.Add(sec)
        Next
    End Sub

    Private Shared Function fncCreate(ByVal xmlItem As XmlElement) As Object
        Dim obj = Activator.CreateInstance(GetType(Section).Assembly.GetType("DataDynamics.ActiveReports." & xmlItem.LocalName, True))
        For Each xmlAttr As XmlAttribute In xmlItem.Attributes
            Dim prop = obj.GetType().GetProperty(xmlAttr.Name)
            If prop.PropertyType.IsEnum Then
                prop.SetValue(obj, [Enum].Parse(prop.PropertyType, xmlAttr.Value), Nothing)
            Else
                prop.SetValue(obj, Convert.ChangeType(xmlAttr.Value, prop.PropertyType, Globalization.CultureInfo.InvariantCulture), Nothing)
            End If
        Next
        Return obj
    End Function

    ''' <summary>
    ''' Fetches records until EOF. Where a group's key changes, that group's footer and those inside
    ''' it close on the previous record (innermost first), then the headers open on the new one.
    ''' </summary>
    Public Sub Run()
        RaiseEvent DataInitialize(Me, EventArgs.Empty)
        Dim lstHeaders = Sections.OfType(Of GroupHeader)().ToList()
        Dim lstFooters = Sections.OfType(Of GroupFooter)().Reverse().ToList()
        Dim secDetail = Sections.OfType(Of Detail)().Single()
        Dim dicPrev As Dictionary(Of String, Object) = Nothing
        mlstPages.Clear()
        mlstPages.Add(New List(Of String))
        Do
            Dim eArgs As New FetchEventArgs
            RaiseEvent FetchData(Me, eArgs)
            If eArgs.EOF Then Exit Do
            Dim dicCur = fncValues()
            Dim intLevel = 0
            If dicPrev IsNot Nothing Then
                intLevel = lstHeaders.FindIndex(Function(h) Not Equals(dicPrev(h.DataField), dicCur(h.DataField)))
                If intLevel < 0 Then intLevel = lstHeaders.Count
                subCloseGroups(lstFooters, intLevel, dicPrev)
            End If
            ' Headers marked new-page start one new page, unless the page is still empty.
            If lstHeaders.Skip(intLevel).Any(Function(h) h.NewPage) AndAlso mlstPages.Last().Count > 0 Then subClosePage(True)
            For intGroup = intLevel To lstHeaders.Count - 1
                For Each txtSum In fncSums(lstFooters(intGroup))
                    mdicSum(txtSum) = 0
                Next
                subPrint(lstHeaders(intGroup), dicCur)
            Next
            For Each txtSum In mdicSum.Keys.ToList()
                mdicSum(txtSum) += fncNumber(dicCur(txtSum.DataField))
            Next
            subPrint(secDetail, dicCur)
            dicPrev = dicCur
        Loop
        If dicPrev IsNot Nothing Then subCloseGroups(lstFooters, 0, dicPrev)
        subClosePage(False)

        Dim sbText As New Text.StringBuilder
        For intPage = 1 To mlstPages.Count
            sbText.AppendLine("[Page " & intPage & "]")
            For Each strLine In mlstPages(intPage - 1)
                sbText.AppendLine(strLine.Replace(PAGE_TOTAL, CStr(mlstPages.Count)))
            Next
        Next
        sbText.AppendLine("[Bookmarks]")
        For Each strMark In secDetail.Bookmarks
            sbText.AppendLine(strMark)
        Next
        _DocumentText = sbText.ToString()
    End Sub

    Private Sub subCloseGroups(ByVal lstFooters As List(Of GroupFooter), ByVal intLevel As Integer, ByVal dicValues As Dictionary(Of String, Object))
        For intGroup = lstFooters.Count - 1 To intLevel Step -1
            subPrint(lstFooters(intGroup), dicValues)
        Next
    End Sub

    ''' <summary>Puts the page header, bound as its controls stand now, on top of the page and the page footer below.</summary>
    Private Sub subClosePage(ByVal blnNext As Boolean)
        For Each sec In Sections.OfType(Of PageHeader)()
            subPrint(sec, fncValues(), 0)
        Next
        For Each sec In Sections.OfType(Of PageFooter)()
            subPrint(sec, fncValues())
        Next
        If blnNext Then mlstPages.Add(New List(Of String))
    End Sub

    ''' <summary>Binds the section's controls, raises its Format event, and prints it when it is visible (at intAt, else last).</summary>
    Private Sub subPrint(ByVal sec As Section, ByVal dicValues As Dictionary(Of String, Object), Optional ByVal intAt As Integer = -1)
        For Each ctl In sec.Controls
            Dim txt = TryCast(ctl, TextBox)
            If txt IsNot Nothing AndAlso txt.SummaryType = "Sum" Then
                txt.Text = mdicSum(txt).ToString(txt.OutputFormat)
            ElseIf txt IsNot Nothing AndAlso txt.SummaryType = "PageCount" Then
                txt.Text = If(txt.SummaryRunning = SummaryRunning.All, CStr(mlstPages.Count), PAGE_TOTAL)
            ElseIf ctl.DataField <> "" Then
                ctl.Text = Convert.ToString(dicValues(ctl.DataField))
            End If
        Next
        sec.OnFormat()
        If Not sec.Visible Then Return
        Dim sbLine As New Text.StringBuilder(sec.Name)
        If sec.BackColor <> Color.White Then sbLine.Append(" BackColor=" & sec.BackColor.Name)
        For Each ctl In sec.Controls.Where(Function(c) c.Visible AndAlso c.Text <> "")
            sbLine.Append(" " & ctl.Name & "=" & ctl.Text)
        Next
        Dim lstPage = mlstPages.Last()
        lstPage.Insert(If(intAt < 0, lstPage.Count, intAt), sbLine.ToString())
    End Sub

    Private Function fncValues() As Dictionary(Of String, Object)
        Return Fields.ToDictionary(Function(f) f.Name, Function(f) f.Value)
    End Function

    Private Shared Function fncSums(ByVal sec As Section) As IEnumerable(Of TextBox)
        Return sec.Controls.OfType(Of TextBox)().Where(Function(t) t.SummaryType = "Sum")
    End Function

    Private Shared Function fncNumber(ByVal objValue As Object) As Decimal
        Dim decValue As Decimal
        Decimal.TryParse(Convert.ToString(objValue), Globalization.NumberStyles.Number, Nothing, decValue)
        Return decValue
    End Function
End Class
