' Holds a form's style settings as string fields that a property grid edits under the Category
' headings and XmlSerializer stores under the XmlElement names. The settings cover colors, fonts,
' alignment and borders for blocks, input controls and label blocks, plus a label link and print
' colors. Most properties pass their value through unchanged. The border thickness and kind
' properties differ: they keep a CSS border keyword in the field. Through an optional blnMakeStyle
' argument they return either that keyword or a Japanese display word. Their setters take the
' display word and store the keyword. No constructor sets defaults, so every string starts as
' Nothing and pblnLblLinkable as False.
Imports System.ComponentModel
Namespace Entity.Base
    ''' <summary>
    ''' XmlRoot names the root element when a style is serialized by itself. The TypeConverter
    ''' attribute routes its grid display through PropertyDisplayConverter.
    ''' </summary>
    <TypeConverter(GetType(AdvFormEditor.Logic.FormControl.PropertyDisplayConverter))> _
    <Serializable(), Xml.Serialization.XmlRoot("clsStyle")> _
    Public Class clsStyle

        ''' <summary>
        ''' Stored as given. Nothing here checks that the text is a valid color, so whatever a
        ''' caller sets is written to the XML file as is.
        ''' </summary>
        Private _pstrGenBgColor As String '[全般]背景色
        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("背景色")> _
        <Category("全般")> _
        <Xml.Serialization.XmlElement("pstrGenBgColor")> _
        Public Property pstrGenBgColor() As String
            Get
                Return Me._pstrGenBgColor
            End Get
            Set(ByVal Value As String)
                Me._pstrGenBgColor = Value
            End Set
        End Property
        ''' <summary>
        ''' Unlike thickness and kind, the block border color has no display mapping and round-trips
        ''' through XML under its own element name.
        ''' </summary>
        Private _pstrBloBorderColor As String '枠線の色
        <Category("ブロック")> _
        <Xml.Serialization.XmlElement("pstrBloBorderColor")> _
        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("枠線の色")> _
        Public Property pstrBloBorderColor() As String
            Get
                Return Me._pstrBloBorderColor
            End Get
            Set(ByVal Value As String)
                Me._pstrBloBorderColor = Value
            End Set
        End Property
        ''' <summary>
        ''' Only the display setter translates. pstrBloBorderThicknessValue writes this field
        ''' directly, so text loaded from XML is kept even when it is none of the three keywords.
        ''' </summary>
        Private _pstrBloBorderThickness As String '枠線の太さ  thin medium thick
        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("枠線の太さ")> _
        <Category("ブロック")> _
        Public Property pstrBloBorderThickness(Optional ByVal blnMakeStyle As Boolean = False) As String
            Get
                ' True returns the stored keyword untouched, and False, the default, maps it to a
                ' display word. For example, after setting 太 the field holds thick, so
                ' pstrBloBorderThickness(True) gives thick and pstrBloBorderThickness() gives 太.
                If blnMakeStyle Then
                    Return Me._pstrBloBorderThickness
                Else
                    ' A stored value that matches none of the three keywords, including Nothing or
                    ' an empty string, falls out of the If chain, and the getter then returns
                    ' Nothing.
                    If Me._pstrBloBorderThickness = "thin" Then
                        Return "細"
                    ElseIf Me._pstrBloBorderThickness = "medium" Then
                        Return "中"
                    ElseIf Me._pstrBloBorderThickness = "thick" Then
                        Return "太"
                    End If
                End If
            End Get
            Set(ByVal Value As String)
                ' Accepts only the three display words. Any other value, including a keyword such
                ' as thick, is ignored and the previous field value stays.
                If Value = "太" Then
                    Me._pstrBloBorderThickness = "thick"
                ElseIf Value = "中" Then
                    Me._pstrBloBorderThickness = "medium"
                ElseIf Value = "細" Then
                    Me._pstrBloBorderThickness = "thin"
                End If
            End Set
        End Property
        ''' <summary>
        ''' The keyword as the XML file holds it. XmlSerializer skips the property above because it
        ''' takes a parameter.
        ''' </summary>
        <Browsable(False)> _
        <Xml.Serialization.XmlElement("pstrBloBorderThickness")> _
        Public Property pstrBloBorderThicknessValue() As String
            Get
                Return Me._pstrBloBorderThickness
            End Get
            Set(ByVal Value As String)
                ' No translation on set: a file value such as medium goes straight into the field,
                ' and pstrBloBorderThickness() then shows it as 中.
                Me._pstrBloBorderThickness = Value
            End Set
        End Property
        ''' <summary>
        ''' The display mapping below covers nine keywords: none, solid, double, dashed, dotted,
        ''' inset, outset, groove and ridge.
        ''' </summary>
        Private _pstrBloBorderKind As String '枠線の種類  none hidden dotted dashed  solid double groove ridge wave inset outset
        ''' <summary>
        ''' 枠線の種類
        ''' </summary>
        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("枠線の種類")> _
        <Category("ブロック")> _
        Public Property pstrBloBorderKind(Optional ByVal blnMakeStyle As Boolean = False) As String
            Get
                ' Same two modes as the thickness property. With True the stored keyword comes
                ' back, and with False its display word, so groove reads as 凹線 and inset as
                ' 凹線（立体）.
                If blnMakeStyle Then
                    Return Me._pstrBloBorderKind
                Else
                    ' Of the keywords noted beside the field, hidden and wave have no display
                    ' word. In display mode they read back as Nothing, while blnMakeStyle True
                    ' still returns them.
                    If Me._pstrBloBorderKind = "none" Then
                        Return "なし"
                    ElseIf Me._pstrBloBorderKind = "solid" Then
                        Return "1本線"
                    ElseIf Me._pstrBloBorderKind = "double" Then
                        Return "2本線"
                    ElseIf Me._pstrBloBorderKind = "dashed" Then
                        Return "破線"
                    ElseIf Me._pstrBloBorderKind = "dotted" Then
                        Return "点線"
                    ElseIf Me._pstrBloBorderKind = "inset" Then
                        Return "凹線（立体）"
                    ElseIf Me._pstrBloBorderKind = "outset" Then
                        Return "凸線（立体）"
                    ElseIf Me._pstrBloBorderKind = "groove" Then
                        Return "凹線"
                    ElseIf Me._pstrBloBorderKind = "ridge" Then
                        Return "凸線"
                    End If
                End If
            End Get
            Set(ByVal Value As String)
                ' Display words must match exactly, including the full-width parentheses in
                ' 凹線（立体）. 凹線 alone maps to groove, so the two stay distinct, and unmatched input
                ' leaves the field unchanged.
                If Value = "なし" Then
                    Me._pstrBloBorderKind = "none"
                ElseIf Value = "1本線" Then
                    Me._pstrBloBorderKind = "solid"
                ElseIf Value = "2本線" Then
                    Me._pstrBloBorderKind = "double"
                ElseIf Value = "破線" Then
                    Me._pstrBloBorderKind = "dashed"
                ElseIf Value = "点線" Then
                    Me._pstrBloBorderKind = "dotted"
                ElseIf Value = "凹線（立体）" Then
                    Me._pstrBloBorderKind = "inset"
                ElseIf Value = "凸線（立体）" Then
                    Me._pstrBloBorderKind = "outset"
                ElseIf Value = "凹線" Then
                    Me._pstrBloBorderKind = "groove"
                ElseIf Value = "凸線" Then
                    Me._pstrBloBorderKind = "ridge"
                End If
            End Set
        End Property
        ''' <summary>
        ''' The keyword as the XML file holds it. XmlSerializer skips the property above because it
        ''' takes a parameter.
        ''' </summary>
        <Browsable(False)> _
        <Xml.Serialization.XmlElement("pstrBloBorderKind")> _
        Public Property pstrBloBorderKindValue() As String
            Get
                Return Me._pstrBloBorderKind
            End Get
            Set(ByVal Value As String)
                ' Raw keyword passthrough for XML that bypasses the display mapping both ways, so
                ' a loaded value outside the mapped set stays in the field unchanged.
                Me._pstrBloBorderKind = Value
            End Set
        End Property
        ''' <summary>
        ''' Input-control settings come in three sets built on one pattern: the Must fields, the Opt
        ''' fields and the plain Ctrl fields. Each is a separate string with no fallback between
        ''' sets, so an unset value is simply Nothing.
        ''' </summary>
        Private _pstrCtrlMustInputColor As String '[入力コントロール]背景色
        <Category("入力コントロール")> _
        <Xml.Serialization.XmlElement("pstrCtrlMustInputColor")> _
        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("必須項目／入力時の背景色")> _
        Public Property pstrCtrlMustInputColor() As String
            Get
                Return Me._pstrCtrlMustInputColor
            End Get
            Set(ByVal Value As String)
                Me._pstrCtrlMustInputColor = Value
            End Set
        End Property
        'add 2006.11.16
        Private _pstrCtrlMustReadColor As String '[入力コントロール]背景色
        ''' <summary>
        ''' Separate from the input-time color of the same set. Both are plain strings and neither
        ''' is derived from the other.
        ''' </summary>
        <Category("入力コントロール")> _
        <Xml.Serialization.XmlElement("pstrCtrlMustReadColor")> _
        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("必須項目／読込時の背景色")> _
        Public Property pstrCtrlMustReadColor() As String
            Get
                Return Me._pstrCtrlMustReadColor
            End Get
            Set(ByVal Value As String)
                Me._pstrCtrlMustReadColor = Value
            End Set
        End Property
        ''' <summary>
        ''' Kept as text, not a number, so any unit or keyword the caller supplies is stored without
        ''' parsing or range checks.
        ''' </summary>
        Private _pstrCtrlMustFontSize As String '文字サイズ
        <Xml.Serialization.XmlElement("pstrCtrlMustFontSize")> _
        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("必須項目／文字サイズ")> _
         <Category("入力コントロール")> _
        Public Property pstrCtrlMustFontSize() As String
            Get
                Return Me._pstrCtrlMustFontSize
            End Get
            Set(ByVal Value As String)
                Me._pstrCtrlMustFontSize = Value
            End Set
        End Property
        Private _pstrCtrlMustFontColor As String '文字色
        <Category("入力コントロール")> _
        <Xml.Serialization.XmlElement("pstrCtrlMustFontColor")> _
         <AdvFormEditor.Logic.FormControl.PropertyDisplayName("必須項目／文字色")> _
        Public Property pstrCtrlMustFontColor() As String
            Get
                Return Me._pstrCtrlMustFontColor
            End Get
            Set(ByVal Value As String)
                Me._pstrCtrlMustFontColor = Value
            End Set
        End Property
        Private _pstrCtrlMustFontDecoration As String '文字装飾
        ''' <summary>
        ''' Free text. No list of allowed decoration values is enforced here.
        ''' </summary>
        <Category("入力コントロール")> _
        <Xml.Serialization.XmlElement("pstrCtrlMustFontDecoration")> _
    <AdvFormEditor.Logic.FormControl.PropertyDisplayName("必須項目／文字装飾")> _
        Public Property pstrCtrlMustFontDecoration() As String
            Get
                Return Me._pstrCtrlMustFontDecoration
            End Get
            Set(ByVal Value As String)
                Me._pstrCtrlMustFontDecoration = Value
            End Set
        End Property
        Private _pstrCtrlMustFontFace As String '使用するフォント
        <Category("入力コントロール")> _
        <Xml.Serialization.XmlElement("pstrCtrlMustFontFace")> _
        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("必須項目／使用するフォント")> _
        Public Property pstrCtrlMustFontFace() As String
            Get
                Return Me._pstrCtrlMustFontFace
            End Get
            Set(ByVal Value As String)
                Me._pstrCtrlMustFontFace = Value
            End Set
        End Property
        Private _pstrCtrlMustAlign As String '文字寄せ
        ''' <summary>
        ''' Alignment text stored as given. Unlike the border properties, it has no
        ''' keyword-to-display mapping.
        ''' </summary>
        <Category("入力コントロール")> _
        <Xml.Serialization.XmlElement("pstrCtrlMustAlign")> _
         <AdvFormEditor.Logic.FormControl.PropertyDisplayName("必須項目／文字寄せ")> _
        Public Property pstrCtrlMustAlign() As String
            Get
                Return Me._pstrCtrlMustAlign
            End Get
            Set(ByVal Value As String)
                Me._pstrCtrlMustAlign = Value
            End Set
        End Property

        ''' <summary>
        ''' Starts the Opt set, which mirrors the Must set field for field with its own XML element
        ''' names, so the two sets are stored independently.
        ''' </summary>
        Private _pstrCtrlOptInputColor As String '[入力コントロール]背景色
        <Xml.Serialization.XmlElement("pstrCtrlOptInputColor")> _
        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("任意項目／入力時の背景色")> _
         <Category("入力コントロール")> _
        Public Property pstrCtrlOptInputColor() As String
            Get
                Return Me._pstrCtrlOptInputColor
            End Get
            Set(ByVal Value As String)
                Me._pstrCtrlOptInputColor = Value
            End Set
        End Property
        'add 2006.11.16
        Private _pstrCtrlOptReadColor As String '[入力コントロール]背景色
        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("任意項目／読込時の背景色")> _
        <Xml.Serialization.XmlElement("pstrCtrlOptReadColor")> _
         <Category("入力コントロール")> _
        Public Property pstrCtrlOptReadColor() As String
            Get
                Return Me._pstrCtrlOptReadColor
            End Get
            Set(ByVal Value As String)
                Me._pstrCtrlOptReadColor = Value
            End Set
        End Property
        Private _pstrCtrlOptFontSize As String '文字サイズ
        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("任意項目／文字サイズ")> _
        <Xml.Serialization.XmlElement("pstrCtrlOptFontSize")> _
         <Category("入力コントロール")> _
        Public Property pstrCtrlOptFontSize() As String
            Get
                Return Me._pstrCtrlOptFontSize
            End Get
            Set(ByVal Value As String)
                Me._pstrCtrlOptFontSize = Value
            End Set
        End Property
        Private _pstrCtrlOptFontColor As String '文字色
        <Xml.Serialization.XmlElement("pstrCtrlOptFontColor")> _
         <AdvFormEditor.Logic.FormControl.PropertyDisplayName("任意項目／文字色")> _
         <Category("入力コントロール")> _
        Public Property pstrCtrlOptFontColor() As String
            Get
                Return Me._pstrCtrlOptFontColor
            End Get
            Set(ByVal Value As String)
                Me._pstrCtrlOptFontColor = Value
            End Set
        End Property
        Private _pstrCtrlOptFontDecoration As String '文字装飾
        <Category("入力コントロール")> _
        <Xml.Serialization.XmlElement("pstrCtrlOptFontDecoration")> _
        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("任意項目／文字装飾")> _
        Public Property pstrCtrlOptFontDecoration() As String
            Get
                Return Me._pstrCtrlOptFontDecoration
            End Get
            Set(ByVal Value As String)
                Me._pstrCtrlOptFontDecoration = Value
            End Set
        End Property
        Private _pstrCtrlOptFontFace As String '使用するフォント
        <Category("入力コントロール")> _
         <Xml.Serialization.XmlElement("pstrCtrlOptFontFace")> _
         <AdvFormEditor.Logic.FormControl.PropertyDisplayName("任意項目／使用するフォント")> _
        Public Property pstrCtrlOptFontFace() As String
            Get
                Return Me._pstrCtrlOptFontFace
            End Get
            Set(ByVal Value As String)
                Me._pstrCtrlOptFontFace = Value
            End Set
        End Property

        ''' <summary>
        ''' Last of the Opt set. The plain Ctrl set that follows uses the same pattern but has no
        ''' read-time color.
        ''' </summary>
        Private _pstrCtrlOptAlign As String '文字寄せ
        <Xml.Serialization.XmlElement("pstrCtrlOptAlign")> _
         <Category("入力コントロール")> _
         <AdvFormEditor.Logic.FormControl.PropertyDisplayName("任意項目／文字寄せ")> _
        Public Property pstrCtrlOptAlign() As String
            Get
                Return Me._pstrCtrlOptAlign
            End Get
            Set(ByVal Value As String)
                Me._pstrCtrlOptAlign = Value
            End Set
        End Property
        Private _pstrCtrlInputColor As String '[入力コントロール]背景色
        ''' <summary>
        ''' The plain Ctrl set shares the 入力コントロール category with the Must and Opt sets, but its
        ''' display names carry no prefix.
        ''' </summary>
        <Category("入力コントロール")> _
        <Xml.Serialization.XmlElement("pstrCtrlInputColor")> _
       <AdvFormEditor.Logic.FormControl.PropertyDisplayName("背景色")> _
        Public Property pstrCtrlInputColor() As String
            Get
                Return Me._pstrCtrlInputColor
            End Get
            Set(ByVal Value As String)
                Me._pstrCtrlInputColor = Value
            End Set
        End Property
        Private _pstrCtrlFontSize As String '文字サイズ
        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("文字サイズ")> _
        <Category("入力コントロール")> _
        <Xml.Serialization.XmlElement("pstrCtrlFontSize")> _
        Public Property pstrCtrlFontSize() As String
            Get
                Return Me._pstrCtrlFontSize
            End Get
            Set(ByVal Value As String)
                Me._pstrCtrlFontSize = Value
            End Set
        End Property
        Private _pstrCtrlFontColor As String '文字色
        <Category("入力コントロール")> _
        <Xml.Serialization.XmlElement("pstrCtrlFontColor")> _
        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("文字色")> _
        Public Property pstrCtrlFontColor() As String
            Get
                Return Me._pstrCtrlFontColor
            End Get
            Set(ByVal Value As String)
                Me._pstrCtrlFontColor = Value
            End Set
        End Property
        Private _pstrCtrlFontDecoration As String '文字装飾
        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("文字装飾")> _
        <Category("入力コントロール")> _
        <Xml.Serialization.XmlElement("pstrCtrlFontDecoration")> _
        Public Property pstrCtrlFontDecoration() As String
            Get
                Return Me._pstrCtrlFontDecoration
            End Get
            Set(ByVal Value As String)
                Me._pstrCtrlFontDecoration = Value
            End Set
        End Property
        Private _pstrCtrlFontFace As String '使用するフォント
        <Category("入力コントロール")> _
        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("使用するフォント")> _
        <Xml.Serialization.XmlElement("pstrCtrlFontFace")> _
        Public Property pstrCtrlFontFace() As String
            Get
                Return Me._pstrCtrlFontFace
            End Get
            Set(ByVal Value As String)
                Me._pstrCtrlFontFace = Value
            End Set
        End Property
        Private _pstrCtrlAlign As String '文字寄せ
        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("文字寄せ")> _
        <Xml.Serialization.XmlElement("pstrCtrlAlign")> _
        <Category("入力コントロール")> _
        Public Property pstrCtrlAlign() As String
            Get
                Return Me._pstrCtrlAlign
            End Get
            Set(ByVal Value As String)
                Me._pstrCtrlAlign = Value
            End Set
        End Property
        ''' <summary>
        ''' Label-block border color, stored as given like the block border color.
        ''' </summary>
        Private _pstrLblBorderColor As String '枠線の色
        <Category("ラベルブロック")> _
        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("枠線の色")> _
        <Xml.Serialization.XmlElement("pstrLblBorderColor")> _
        Public Property pstrLblBorderColor() As String
            Get
                Return Me._pstrLblBorderColor
            End Get
            Set(ByVal Value As String)
                Me._pstrLblBorderColor = Value
            End Set
        End Property
        ''' <summary>
        ''' Same keyword and display mapping as pstrBloBorderThickness, but on its own field, so
        ''' block and label borders can differ.
        ''' </summary>
        Private _pstrLblBorderThickness As String '枠線の太さ  thin medium thick
        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("枠線の太さ")> _
        <Category("ラベルブロック")> _
        Public Property pstrLblBorderThickness(Optional ByVal blnMakeStyle As Boolean = False) As String
            Get
                ' For example, a stored medium gives 中 with no argument and medium with True. A
                ' stored value outside thin, medium and thick gives Nothing in display mode.
                If blnMakeStyle Then
                    Return Me._pstrLblBorderThickness
                Else
                    If Me._pstrLblBorderThickness = "thin" Then
                        Return "細"
                    ElseIf Me._pstrLblBorderThickness = "medium" Then
                        Return "中"
                    ElseIf Me._pstrLblBorderThickness = "thick" Then
                        Return "太"
                    End If
                End If
            End Get
            Set(ByVal Value As String)
                ' Only 太, 中 and 細 change the field. Anything else, including an empty string,
                ' leaves the current keyword in place.
                If Value = "太" Then
                    Me._pstrLblBorderThickness = "thick"
                ElseIf Value = "中" Then
                    Me._pstrLblBorderThickness = "medium"
                ElseIf Value = "細" Then
                    Me._pstrLblBorderThickness = "thin"
                End If
            End Set
        End Property
        ''' <summary>
        ''' Mirrors pstrBloBorderKind on a separate field, with the same nine keywords mapped to the
        ''' same display words.
        ''' </summary>
        Private _pstrLblBorderKind As String '枠線の種類  none hidden dotted dashed  solid double groove ridge wave inset outset
        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("枠線の種類")> _
        <Category("ラベルブロック")> _
        Public Property pstrLblBorderKind(Optional ByVal blnMakeStyle As Boolean = False) As String
            Get
                If blnMakeStyle Then
                    Return Me._pstrLblBorderKind
                Else
                    ' Falls through to Nothing for any keyword outside the nine listed, such as
                    ' hidden.
                    If Me._pstrLblBorderKind = "none" Then
                        Return "なし"
                    ElseIf Me._pstrLblBorderKind = "solid" Then
                        Return "1本線"
                    ElseIf Me._pstrLblBorderKind = "double" Then
                        Return "2本線"
                    ElseIf Me._pstrLblBorderKind = "dashed" Then
                        Return "破線"
                    ElseIf Me._pstrLblBorderKind = "dotted" Then
                        Return "点線"
                    ElseIf Me._pstrLblBorderKind = "inset" Then
                        Return "凹線（立体）"
                    ElseIf Me._pstrLblBorderKind = "outset" Then
                        Return "凸線（立体）"
                    ElseIf Me._pstrLblBorderKind = "groove" Then
                        Return "凹線"
                    ElseIf Me._pstrLblBorderKind = "ridge" Then
                        Return "凸線"
                    End If
                End If
            End Get
            Set(ByVal Value As String)
                ' Exact display words only. A keyword such as solid passed here is ignored rather
                ' than stored.
                If Value = "なし" Then
                    Me._pstrLblBorderKind = "none"
                ElseIf Value = "1本線" Then
                    Me._pstrLblBorderKind = "solid"
                ElseIf Value = "2本線" Then
                    Me._pstrLblBorderKind = "double"
                ElseIf Value = "破線" Then
                    Me._pstrLblBorderKind = "dashed"
                ElseIf Value = "点線" Then
                    Me._pstrLblBorderKind = "dotted"
                ElseIf Value = "凹線（立体）" Then
                    Me._pstrLblBorderKind = "inset"
                ElseIf Value = "凸線（立体）" Then
                    Me._pstrLblBorderKind = "outset"
                ElseIf Value = "凹線" Then
                    Me._pstrLblBorderKind = "groove"
                ElseIf Value = "凸線" Then
                    Me._pstrLblBorderKind = "ridge"
                End If
            End Set
        End Property
        Private _pstrLblBgColor As String '背景色
        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("背景色")> _
        <Category("ラベルブロック")> _
        <Xml.Serialization.XmlElement("pstrLblBgColor")> _
        Public Property pstrLblBgColor() As String
            Get
                Return Me._pstrLblBgColor
            End Get
            Set(ByVal Value As String)
                Me._pstrLblBgColor = Value
            End Set
        End Property
        Private _pstrLblFontSize As String '文字サイズ
        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("文字サイズ")> _
        <Category("ラベルブロック")> _
        <Xml.Serialization.XmlElement("pstrLblFontSize")> _
        Public Property pstrLblFontSize() As String
            Get
                Return Me._pstrLblFontSize
            End Get
            Set(ByVal Value As String)
                Me._pstrLblFontSize = Value
            End Set
        End Property
        Private _pstrLblFontColor As String '文字色
        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("文字色")> _
        <Category("ラベルブロック")> _
        <Xml.Serialization.XmlElement("pstrLblFontColor")> _
        Public Property pstrLblFontColor() As String
            Get
                Return Me._pstrLblFontColor
            End Get
            Set(ByVal Value As String)
                Me._pstrLblFontColor = Value
            End Set
        End Property
        Private _pstrLblFontDecoration As String '文字装飾
        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("文字装飾")> _
        <Category("ラベルブロック")> _
        <Xml.Serialization.XmlElement("pstrLblFontDecoration")> _
        Public Property pstrLblFontDecoration() As String
            Get
                Return Me._pstrLblFontDecoration
            End Get
            Set(ByVal Value As String)
                Me._pstrLblFontDecoration = Value
            End Set
        End Property
        Private _pstrLblFontFace As String '使用するフォント
        <Category("ラベルブロック")> _
             <AdvFormEditor.Logic.FormControl.PropertyDisplayName("使用するフォント")> _
        <Xml.Serialization.XmlElement("pstrLblFontFace")> _
        Public Property pstrLblFontFace() As String
            Get
                Return Me._pstrLblFontFace
            End Get
            Set(ByVal Value As String)
                Me._pstrLblFontFace = Value
            End Set
        End Property
        Private _pstrLblAlign As String '文字寄せ　文字寄せのラベルとブロック
        <Xml.Serialization.XmlElement("pstrLblAlign")> _
        <Category("ラベルブロック")> _
        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("文字寄せ")> _
        Public Property pstrLblAlign() As String
            Get
                Return Me._pstrLblAlign
            End Get
            Set(ByVal Value As String)
                Me._pstrLblAlign = Value
            End Set
        End Property

        'add 2006.09.11
        Private _pblnLblLinkable As Boolean
        ''' <summary>
        ''' A Boolean that defaults to False, so a style read from XML without this element has it
        ''' off. No code here ties it to pstrLblLinkURL.
        ''' </summary>
        <Xml.Serialization.XmlElement("pblnLblLinkable")> _
       <AdvFormEditor.Logic.FormControl.PropertyDisplayName("URLリンク有無")> _
        <Category("ラベルブロック")> _
        Public Property pblnLblLinkable() As Boolean
            Get
                Return Me._pblnLblLinkable
            End Get
            Set(ByVal Value As Boolean)
                Me._pblnLblLinkable = Value
            End Set
        End Property

        ''' <summary>
        ''' Stored as given with no URL format check, and set independently of pblnLblLinkable.
        ''' </summary>
        Private _pstrLblLinkURL As String
        <Category("ラベルブロック")> _
            <AdvFormEditor.Logic.FormControl.PropertyDisplayName("リンク先URL")> _
        <Xml.Serialization.XmlElement("pstrLblLinkURL")> _
        Public Property pstrLblLinkURL() As String
            Get
                Return Me._pstrLblLinkURL
            End Get
            Set(ByVal Value As String)
                Me._pstrLblLinkURL = Value
            End Set
        End Property
        'add 2006.11.24
        Private _pstrCtrlPrintColor As String '背景色
        ''' <summary>
        ''' The XML element name keeps a leading underscore, _pstrCtrlPrintColor, unlike most
        ''' elements. A file must use that exact name or the value is not read back.
        ''' </summary>
        <Category("ラベルブロック")> _
        <Xml.Serialization.XmlElement("_pstrCtrlPrintColor")> _
         <AdvFormEditor.Logic.FormControl.PropertyDisplayName("セル背景色")> _
        Public Property pstrCtrlPrintColor() As String
            Get
                Return Me._pstrCtrlPrintColor
            End Get
            Set(ByVal Value As String)
                Me._pstrCtrlPrintColor = Value
            End Set
        End Property

        Private _pstrPrintFontColor As String '文字色
        ''' <summary>
        ''' Shares the ラベルブロック category and the 文字色 display name with pstrLblFontColor. It is still
        ''' stored on its own field under the element _pstrPrintFontColor, so the two never share a
        ''' value.
        ''' </summary>
        <Category("ラベルブロック")> _
        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("文字色")> _
        <Xml.Serialization.XmlElement("_pstrPrintFontColor")> _
        Public Property pstrPrintFontColor() As String
            Get
                Return Me._pstrPrintFontColor
            End Get
            Set(ByVal Value As String)
                Me._pstrPrintFontColor = Value
            End Set
        End Property
    End Class
End Namespace
