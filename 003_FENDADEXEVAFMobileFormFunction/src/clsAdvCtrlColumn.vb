' Defines the metadata for one form column and the two-language title text that can be written
' onto an HTML control. clsAdvCtrlColumn holds several values together: the control IDs bound to
' the column, the column name with its quoting style, the input stage, the input type, and a
' clsAdvFormatBase that controls display and validation. pstrColumnNameEscape rebuilds the quoted
' column name each time it is read. clsAdvTitleResource stores a Japanese and an English title.
' Its mSetTitle finds a control on the form, picks the title for the requested language, and
' writes it as inner text or as an input value.
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.UI
Imports System.Xml.Serialization
Imports FENDADEX.EV.AF.Form.Function

<Serializable()> _
Public Class clsAdvCtrlColumn

    Private _pstrTitleCtrlName As String
    Private _paobjTitleHTMLCustom As clsAdvHTMLCustomBase()
    Private _pastrCtrlName As String()
    Private _paobjHTMLCustom As clsAdvHTMLCustomBase()
    Private _pstrColumnName As String
    Private _penumColumnEscape As clsDefinition.enumColumnEscapeType = clsDefinition.enumColumnEscapeType.NoneType
    Private _pstrInputStage As String
    Private _pobjFormat As clsAdvFormatBase
    Private _penumInputType As clsDefinition.enumInputType
    Private _pblnIsReadOnly As Boolean
    Private _penumColumnDataType As clsDefinition.enumColumnType = clsDefinition.enumColumnType.CharType

    Public Sub New()
    End Sub

    Public Sub New(ByVal vastrCtrlName() As String, ByVal vstrColumnName As String, ByVal vstrTitleCtrlName As String, ByVal vstrInputStage As String, ByVal venumInputType As clsDefinition.enumInputType, ByVal vobjDisplayFormat As clsAdvFormatBase)
        _pastrCtrlName = vastrCtrlName
        ' penumColumnEscape still holds its NoneType initializer when this line runs. Setting
        ' penumColumnEscape later does not re-run this conversion on the stored name; that setting
        ' only changes what pstrColumnNameEscape adds around the name.
        _pstrColumnName = clsMethod.ColumnEscapeType(vstrColumnName, penumColumnEscape)
        _pstrInputStage = vstrInputStage
        _penumInputType = venumInputType
        _pobjFormat = vobjDisplayFormat
        _pstrTitleCtrlName = vstrTitleCtrlName
    End Sub

    Public Property pstrTitleCtrlName() As String
        Get
            Return _pstrTitleCtrlName
        End Get
        Set(ByVal value As String)
            _pstrTitleCtrlName = value
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer can only read or write these listed subclasses inside the base-typed array, so
    ''' an element of any other clsAdvHTMLCustomBase subclass makes serialization throw.
    ''' </summary>
    <XmlArrayItem(GetType(clsAdvHTMLCustomVisible)), XmlArrayItem(GetType(clsAdvHTMLCustomAttribute)), XmlArrayItem(GetType(clsAdvHTMLCustomTitle))>
    Public Property paobjTitleHTMLCustom() As clsAdvHTMLCustomBase()
        Get
            Return _paobjTitleHTMLCustom
        End Get
        Set(ByVal value As clsAdvHTMLCustomBase())
            _paobjTitleHTMLCustom = value
        End Set
    End Property

    Public Property pastrCtrlName() As String()
        Get
            Return _pastrCtrlName
        End Get
        Set(ByVal value As String())
            _pastrCtrlName = value
        End Set
    End Property

    <XmlArrayItem(GetType(clsAdvHTMLCustomAttribute)), XmlArrayItem(GetType(clsAdvHTMLCustomVisible)), XmlArrayItem(GetType(clsAdvHTMLCustomTitle))>
    Public Property paobjHTMLCustom() As clsAdvHTMLCustomBase()
        Get
            Return _paobjHTMLCustom
        End Get
        Set(ByVal value As clsAdvHTMLCustomBase())
            _paobjHTMLCustom = value
        End Set
    End Property
    Public Property pstrColumnName() As String
        Get
            Return _pstrColumnName
        End Get
        Set(ByVal value As String)
            _pstrColumnName = value
        End Set
    End Property

    Public Property penumColumnEscape() As clsDefinition.enumColumnEscapeType
        Get
            Return _penumColumnEscape
        End Get
        Set(ByVal value As clsDefinition.enumColumnEscapeType)
            _penumColumnEscape = value
        End Set
    End Property

    Public Property pstrInputStage() As String
        Get
            Return _pstrInputStage
        End Get
        Set(ByVal value As String)
            _pstrInputStage = value
        End Set
    End Property
    Public Property pobjFormat() As clsAdvFormatBase
        Get
            Return _pobjFormat
        End Get
        Set(ByVal value As clsAdvFormatBase)
            _pobjFormat = value
        End Set
    End Property

    Public Property penumInputType() As clsDefinition.enumInputType
        Get
            Return _penumInputType
        End Get
        Set(ByVal value As clsDefinition.enumInputType)
            _penumInputType = value
        End Set
    End Property

    ''' <summary>
    ''' This value is left out of XML, so a deserialized column always starts read/write (False);
    ''' penumColumnDataType below likewise comes back as CharType.
    ''' </summary>
    <XmlIgnore()> _
    Public Property pblnIsReadOnly() As Boolean
        Get
            Return _pblnIsReadOnly
        End Get
        Set(ByVal value As Boolean)
            _pblnIsReadOnly = value
        End Set
    End Property

    <XmlIgnore()> _
    Public Property penumColumnDataType() As clsDefinition.enumColumnType
        Get
            Return _penumColumnDataType
        End Get
        Set(ByVal value As clsDefinition.enumColumnType)
            _penumColumnDataType = value
        End Set
    End Property

    ''' <summary>
    ''' The result is rebuilt from pstrColumnName on every read. For the name Amount, BracketType
    ''' gives [Amount], DoubleQuotation gives "Amount", and any other escape type returns the name
    ''' unchanged.
    ''' </summary>
    Public ReadOnly Property pstrColumnNameEscape() As String
        Get
            Select Case Me.penumColumnEscape
                Case clsDefinition.enumColumnEscapeType.BracketType
                    Return String.Format("[{0}]", pstrColumnName)
                Case clsDefinition.enumColumnEscapeType.DoubleQuotation
                    Return String.Format("""{0}""", pstrColumnName)
                Case Else
                    Return pstrColumnName
            End Select
        End Get
    End Property


End Class

''' <summary>
''' Holds one title in Japanese and, optionally, in English. mSetTitle chooses between them by
''' language code and writes the choice onto an HTML control.
''' </summary>
<Serializable()> _
Public Class clsAdvTitleResource

    Private _pstrja As String
    Private _pstren As String

    Public Sub New()
    End Sub

    ''' <summary>
    ''' With only the Japanese text given, pstren stays Nothing, so every language other than "ja"
    ''' falls back to the Japanese title.
    ''' </summary>
    Public Sub New(ByVal vstrja As String)
        _pstrja = vstrja
        _pstren = Nothing
    End Sub

    Public Sub New(ByVal vstrja As String, ByVal vstren As String)
        _pstrja = vstrja
        _pstren = vstren
    End Sub

    Public Property pstrja() As String
        Get
            Return _pstrja
        End Get
        Set(ByVal value As String)
            _pstrja = value
        End Set
    End Property

    Public Property pstren() As String
        Get
            Return _pstren
        End Get
        Set(ByVal value As String)
            _pstren = value
        End Set
    End Property


    ''' <summary>
    ''' Finds the control by ID on the form and hands it to the control overload below. A missing
    ''' control raises an Exception that names the ID. A control that is found but is not an
    ''' HtmlControl fails in CType with InvalidCastException.
    ''' </summary>
    Public Sub mSetTitle(ByVal vobjForm As HtmlForm, ByVal vstrCtrlName As String, ByVal vstrLanguageCode As String)

        Dim objControl As HtmlControl = CType(vobjForm.FindControl(vstrCtrlName), HtmlControl)

        If objControl Is Nothing Then
            Throw New Exception(String.Format("指定したコントロール{0}が見つかりませんでした", vstrCtrlName))
        End If

        mSetTitle(objControl, vstrLanguageCode)

    End Sub

    Public Sub mSetTitle(ByRef robjControl As HtmlControl, ByVal vstrLanguageCode As String)

        ' For "ja", only pstrja is used. Any other code prefers pstren and falls back to pstrja.
        ' When the chosen text is empty, the method returns without touching the control.
        Dim vstrTitle As String = Nothing

        If vstrLanguageCode = "ja" Then

            If String.IsNullOrEmpty(Me.pstrja) Then
                Return
            End If

            vstrTitle = Me.pstrja

        Else

            If String.IsNullOrEmpty(Me.pstren) Then
                If String.IsNullOrEmpty(Me.pstrja) Then
                    Return
                End If
                vstrTitle = Me.pstrja
            Else
                vstrTitle = Me.pstren
            End If

        End If

        ' Only the immediate base type's name is compared. A control that derives from
        ' HtmlContainerControl or HtmlInputControl through an intermediate class matches no case
        ' and keeps its old text.
        Select Case robjControl.GetType.BaseType.Name
            Case "HtmlContainerControl"
                Dim objControl As HtmlContainerControl = CType(robjControl, HtmlContainerControl)
                objControl.InnerText = vstrTitle
            Case "HtmlInputControl"
                Dim objControl As HtmlInputControl = CType(robjControl, HtmlInputControl)
                objControl.Value = vstrTitle
        End Select


    End Sub

End Class
