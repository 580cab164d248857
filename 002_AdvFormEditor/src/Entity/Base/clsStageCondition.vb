' Holds one stage condition of an application form as a settings object that a property grid edits
' and XmlSerializer writes and reads. Each value sits in a private field behind a get/set property
' that passes it through unchanged. The XmlElement strings fix the element names, so changing one
' changes the file format. The constructor resets every field except the key name to an empty
' string, zero or a new list. As a result, a new object starts with no Nothing values, including
' the one XmlSerializer creates before filling in the elements it finds.
Imports System.ComponentModel

Namespace Entity.Base

    ''' <summary>
    ''' The TypeConverter attribute routes how a property grid shows this object through
    ''' PropertyDisplayConverter. XmlRoot fixes the root element name when a condition is serialized
    ''' on its own.
    ''' </summary>
    <TypeConverter(GetType(AdvFormEditor.Logic.FormControl.PropertyDisplayConverter))> _
    <Serializable(), Xml.Serialization.XmlRoot("clsStageCondition")> _
    Public Class clsStageCondition

        'オブジェクトの名称　追加 2006/4/28
        Private _pstrKeyName As String = "" 'add 2006/12/28 初期値""を指定
        ' キー名プロパティ
        <Xml.Serialization.XmlElement("pstrKeyName")> _
        <Category("申請フォーム")> _
        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("ステージ条件キー名")> _
        Public Property pstrKeyName() As String
            Get
                Return Me._pstrKeyName
            End Get
            Set(ByVal value As String)
                Me._pstrKeyName = value
            End Set
        End Property

        'add 2007.1.15　JavaScript実行ステージ指定
        Private _pstrJudgeStage As String = "" '<Apply,Reject,Cancel>

        <Category("申請フォーム")> _
        <Xml.Serialization.XmlElement("pstrJudgeStage")> _
        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("ステージ条件判定処理実行ステージ")> _
        Public Property pstrJudgeStage() As String
            Get
                Return _pstrJudgeStage
            End Get
            Set(ByVal Value As String)
                _pstrJudgeStage = Value
            End Set
        End Property


        'add 2007.8.16
        Private _pshtActType As Short = 0

        ''' <summary>
        ''' A Short passed through as is. Zero is the default and no range is checked here, so
        ''' callers own which values are valid.
        ''' </summary>
        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("判定時動作フラグ")> _
        <Category("申請フォーム")> _
        <Xml.Serialization.XmlElement("pshtActType")> _
        Public Property pshtActType() As Short
            Get
                Return _pshtActType
            End Get
            Set(ByVal Value As Short)
                _pshtActType = Value
            End Set
        End Property
        'add end

        'add 2007.8.23
        Private _pstrTagName As String = ""

        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("条件比較タグ名")> _
        <Category("申請フォーム")> _
        <Xml.Serialization.XmlElement("pstrTagName")> _
        Public Property pstrTagName() As String
            Get
                Return _pstrTagName
            End Get
            Set(ByVal Value As String)
                _pstrTagName = Value
            End Set
        End Property
        'add end 



        'add 2007.8.23

        Private _pstrValue As String = "" '比較値
        <Category("申請フォーム")> _
        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("条件比較値")> _
        <Xml.Serialization.XmlElement("pstrValue")> _
        Public Property pstrValue() As String
            Get
                Return _pstrValue
            End Get
            Set(ByVal Value As String)
                _pstrValue = Value
            End Set
        End Property
        'add end
        'add 2007.8.23

        Private _pshtCondition As Short = 0 '条件
        ''' <summary>
        ''' Kept beside pstrCondition with no link between them, so setting one never updates the
        ''' other.
        ''' </summary>
        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("条件")> _
        <Category("申請フォーム")> _
        <Xml.Serialization.XmlElement("pshtCondition")> _
        Public Property pshtCondition() As Short
            Get
                Return _pshtCondition
            End Get
            Set(ByVal Value As Short)
                _pshtCondition = Value
            End Set
        End Property
        'add end

        'add 2007.8.23

        Private _pstrCondition As String = "" '条件
        <Category("申請フォーム")> _
        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("条件文字")> _
        <Xml.Serialization.XmlElement("pstrCondition")> _
        Public Property pstrCondition() As String
            Get
                Return _pstrCondition
            End Get
            Set(ByVal Value As String)
                _pstrCondition = Value
            End Set
        End Property
        'add end

        'add 2007.8.30
        Private _pobjConditionList As ArrayList
        'add end

        'add 2007.8.30
        <Category("申請フォーム")> _
        <AdvFormEditor.Logic.FormControl.PropertyDisplayName("ステージ条件キー名")> _
        <Xml.Serialization.XmlElement("pobjConditionList")> _
        Public Property pobjConditionList() As ArrayList
            Get
                ' Returns the list object itself, not a copy, so items a caller adds land in this
                ' condition directly.
                Return _pobjConditionList
            End Get
            Set(ByVal Value As ArrayList)
                _pobjConditionList = Value
            End Set

        End Property
        'add end

        ' コンストラクタ
        Public Sub New()
            'add 2007.1.17
            _pstrJudgeStage = ""
            'add end

            'add 2007.8.16
            _pshtActType = 0
            'add end

            _pstrTagName = ""
            _pstrValue = ""

            _pshtCondition = 0
            _pstrCondition = ""

            ' Creating the list here lets callers add items straight away without first checking
            ' for Nothing.
            _pobjConditionList = New ArrayList() 'add 2007.8.30
        End Sub
    End Class
End Namespace
