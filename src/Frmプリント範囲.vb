''' <summary>
''' Print-range form: the conditions the report was asked for, read by RptMT2442_Out when it
''' builds its print-condition header. The start fills it from the input file; it is never shown,
''' so its boxes are left out of Controls and keep the Visible value the start gives them.
''' </summary>
Public Class Frmプリント範囲
    Inherits Form

    Public Structure udt項目Data
        Public mintFlag As Integer
        Public mintPosY As Integer
        Public mstrName As String
        Public mintToTxtFlag As Integer
    End Structure

    ''' <summary>The 23 condition items, 1 to 23, in the order Sub検索条件格納 walks them.</summary>
    Public gudt項目Data(23) As udt項目Data

    Public lbl年月 As New Label
    Public txt店舗From, txt店舗To As New TextBox
    Public txt年月From, txt年月To As New TextBox
    Public txt日付From, txt日付To As New TextBox
    Public txt大分類From, txt大分類To As New TextBox
    Public txt分類From, txt分類To As New TextBox
    Public txt部門From, txt部門To As New TextBox
    Public txt仕入先From, txt仕入先To As New TextBox
    Public txtメーカーFrom, txtメーカーTo As New TextBox
    Public txt商品From, txt商品To As New TextBox
    Public txt得意先From, txt得意先To As New TextBox
    Public txt担当者From, txt担当者To As New TextBox
    Public txtクラスFrom, txtクラスTo As New TextBox
    Public txt委託From, txt委託To As New TextBox
    Public txtレポートFrom, txtレポートTo As New TextBox
    Public txtレジFrom, txtレジTo As New TextBox
    Public txt品番From, txt品番To As New TextBox
    Public txtカラーFrom, txtカラーTo As New TextBox
    Public txtサイズFrom, txtサイズTo As New TextBox
    Public txt季節From, txt季節To As New TextBox
    Public txt年月日From, txt年月日To As New TextBox
    Public txt年月日２From, txt年月日２To As New TextBox
    Public txt年月日３From, txt年月日３To As New TextBox
    Public txt年月日４From, txt年月日４To As New TextBox
End Class
