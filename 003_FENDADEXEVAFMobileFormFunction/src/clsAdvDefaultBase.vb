' Fills HTML form controls with a default value that each subclass computes in mInitDefaultValue.
' That method must run before mHTMLSetDefaultValue so that pstrDefaultValue is current. The public
' overloads look up controls by name, either once or once per repeated row. They pass each group
' to a private method, which writes the value according to the first control's type.
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

#Region " デフォルト値"
<Serializable(), Xml.Serialization.XmlInclude(GetType(clsAdvDefaultFixedValue)), Xml.Serialization.XmlInclude(GetType(clsAdvDefaultDate)), Xml.Serialization.XmlInclude(GetType(clsAdvDefaultApplicantValue))> _
Public MustInherit Class clsAdvDefaultBase

    Public Sub New()
    End Sub

#Region "メンバー"
    Private _pstrDefaultValue As String
    ''' <summary>
    ''' Not written to XML, while subclass settings such as the fixed value or today flag are, so
    ''' the value must be rebuilt by mInitDefaultValue after loading.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> _
    Public Property pstrDefaultValue() As String
        Get
            Return _pstrDefaultValue
        End Get
        Set(value As String)
            _pstrDefaultValue = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' デフォルト値を設定する
    ''' </summary>
    ''' <param name="vintJobNumber"></param>
    ''' <remarks></remarks>
    Public Overridable Sub mInitDefaultValue(ByVal vintJobNumber As Integer)
        ' Base rule is no default, so text fields are cleared and checkboxes or radio buttons with
        ' a non-empty value end up unchecked.
        Me._pstrDefaultValue = ""
    End Sub


    ''' <summary>
    ''' デフォルト表示：HTML（単一項目用）
    ''' </summary>
    ''' <param name="vobjForm">Webフォーム</param>
    ''' <param name="vastrCtrlName">デフォルト表示対象項目名</param>
    ''' <param name="vobjFormat">表示フォーマット</param>
    ''' <remarks>デフォルト表示対象項目が複数の場合はオーバーロードを使用すること</remarks>
    Public Sub mHTMLSetDefaultValue(ByVal vobjForm As HtmlForm, ByVal vobjFormat As clsAdvFormatBase, ByVal vastrCtrlName As String())
        ' Each name must resolve to an HtmlControl, and at least one name is needed because the
        ' private method reads the first element.
        Dim larobjControli As HtmlControl() = Nothing
        For Each lstrCtrlName In vastrCtrlName
            Call clsMethod.mArrayAdd(larobjControli, CType(vobjForm.FindControl(lstrCtrlName), HtmlControl))
        Next
        Call Me.mHTMLSetDefaultValue(larobjControli, vobjFormat)
    End Sub

    ''' <summary>
    ''' デフォルト表示：HTML（繰り返し項目用）
    ''' </summary>
    ''' <param name="vobjForm">Webフォーム</param>
    ''' <param name="vastrCtrlName">デフォルト表示対象項目名（複数）</param>
    ''' <param name="vobjFormat">表示フォーマット</param>
    ''' <param name="vstrDetailCountFormat">繰り返し回数フォーマット</param>
    ''' <param name="vintLoopMax">繰り返し回数</param>
    ''' <param name="vintStartIndex">繰り返し開始回数（デフォルト値1）</param>
    ''' <remarks>繰り返し回数は1から開始の連番であること</remarks>
    Public Sub mHTMLSetDefaultValue(ByVal vobjForm As HtmlForm, ByVal vobjFormat As clsAdvFormatBase, ByVal vastrCtrlName As String(), ByVal vstrDetailCountFormat As String, ByVal vintLoopMax As Integer, Optional ByVal vintStartIndex As Integer = 1)
        ' Row numbers run from vintStartIndex to vintLoopMax inclusive; if the start exceeds the
        ' maximum, nothing is set.
        For lintLoop As Integer = vintStartIndex To vintLoopMax
            Dim larobjControli As HtmlControl() = Nothing
            For Each lstrCtrlName In vastrCtrlName
                'name属性とid属性が異なる場合があるため
                Dim laobjControl As Control = vobjForm.FindControl(lstrCtrlName & "_" & String.Format(vstrDetailCountFormat, lintLoop))
                ' Placeholder fallback: with format "00" at row 3, "txtAmt" is found as
                ' "txtAmt_03", while "row{0}Amt" becomes "row_03Amt". IndexOf > 0 means a
                ' placeholder at the very start of a name is never tried.
                If laobjControl Is Nothing AndAlso lstrCtrlName.IndexOf("{0}") > 0 Then
                    laobjControl = vobjForm.FindControl(String.Format(lstrCtrlName, "_" & String.Format(vstrDetailCountFormat, lintLoop)))
                End If
                ' A missing control ends the whole call, not just this row, so earlier rows keep
                ' their new values and later rows are left untouched.
                If laobjControl Is Nothing Then Exit Sub
                Call clsMethod.mArrayAdd(larobjControli, CType(laobjControl, HtmlControl))
            Next
            Call Me.mHTMLSetDefaultValue(larobjControli, vobjFormat)
            larobjControli = Nothing
        Next
    End Sub

    Private Sub mHTMLSetDefaultValue(ByRef raobjControl As HtmlControl(), ByVal vobjFormat As clsAdvFormatBase)
        ' The first control's runtime type picks the case; types not listed here are left
        ' unchanged.
        Select Case raobjControl(0).GetType.Name
            Case "HtmlInputText"
                With DirectCast(raobjControl(0), HtmlInputText)
                    ' Numeric formatting applies only when the format's type name matches
                    ' clsAdvFormatNumeric and the value parses as a Double; otherwise the raw
                    ' string is written.
                    If vobjFormat.GetType.Name = GetType(clsAdvFormatNumeric).Name And Double.TryParse(pstrDefaultValue, 0) Then
                        Dim lobjNumeric As clsAdvFormatNumeric = DirectCast(vobjFormat, clsAdvFormatNumeric)
                        Dim lstrFormat As String
                        If lobjNumeric.pblnCommaEdit Then
                            lstrFormat = "###,###,##0"
                        Else
                            lstrFormat = "0"
                        End If
                        ' The last decimal place is "0", so it is always shown. With commas and 1
                        ' decimal the format is "###,###,##0.0", and 1234.5 shows as "1,234.5".
                        For l As Integer = 1 To lobjNumeric.pintDecimal
                            If l = 1 Then lstrFormat &= "."
                            If l = lobjNumeric.pintDecimal Then
                                lstrFormat &= "0"
                            Else
                                lstrFormat &= "#"
                            End If
                        Next
                        ' Only the plain case without commas or decimals keeps the raw text, so
                        ' input like "007" is not reformatted.
                        If lstrFormat = "0" Then
                            .Value = pstrDefaultValue
                        Else
                            .Value = Format(Double.Parse(pstrDefaultValue), lstrFormat)
                        End If
                    Else
                        .Value = pstrDefaultValue
                    End If
                End With
            Case "HtmlInputHidden"
                With DirectCast(raobjControl(0), HtmlInputHidden)
                    .Value = pstrDefaultValue
                End With
            Case "HtmlTextArea"
                With DirectCast(raobjControl(0), HtmlTextArea)
                    .Value = pstrDefaultValue
                End With
            Case "HtmlInputCheckBox"
                With DirectCast(raobjControl(0), HtmlInputCheckBox)
                    ' Checked exactly when the default equals the checkbox's own value attribute.
                    If pstrDefaultValue = .Value Then
                        .Checked = True
                    Else
                        .Checked = False
                    End If
                End With
            Case "HtmlSelect"
                With DirectCast(raobjControl(0), HtmlSelect)
                    .Value = pstrDefaultValue
                End With
            Case "HtmlInputRadioButton"
                ' Every button in the group is visited, so each one whose value equals the default
                ' is checked and the rest are cleared; with no match the group ends up unchecked.
                For Each lobjControli As HtmlInputRadioButton In raobjControl
                    If lobjControli.Value = pstrDefaultValue Then
                        lobjControli.Checked = True
                    Else
                        lobjControli.Checked = False
                    End If
                Next
        End Select
    End Sub

End Class
#End Region
