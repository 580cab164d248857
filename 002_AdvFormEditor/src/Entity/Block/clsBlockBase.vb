' Defines the abstract base for form blocks, holding a block's line controls, table name, index
' and name. Each subclass must supply HTML through four abstract read-only properties whose names
' cover layout, print and PDF. Two pairs of properties share one field each: pobjLine with
' pobjColumn, and pstrXMLSaveTableName with pstrTableName. Only the first of each pair reaches
' XML.
Option Explicit On
Namespace Entity.Block

    ''' <summary>
    ''' XmlInclude lists the subclasses XmlSerializer may meet where clsBlockBase is declared, so it
    ''' can write and read the concrete type. A new subclass must be added here to be serialized.
    ''' </summary>
    <Serializable()> _
    <Xml.Serialization.XmlInclude(GetType(clsBlockDummy))> _
    <Xml.Serialization.XmlInclude(GetType(clsBlockLabel))> _
    <Xml.Serialization.XmlInclude(GetType(clsBlockDetail))> _
    <Xml.Serialization.XmlInclude(GetType(clsBlockMultiLine))> _
    Public MustInherit Class clsBlockBase

        ''' <summary>
        ''' Protected so subclasses use the array directly. It stays Nothing until set, since no
        ''' constructor creates it.
        ''' </summary>
        Protected _pobjLine() As AdvFormEditor.Entity.Line.clsLineCtrlBase
        Private _pstrTableName As String

        Public Overridable Property pstrXMLSaveTableName() As String
            Get
                Return _pstrTableName
            End Get
            Set(ByVal Value As String)
                _pstrTableName = Value
            End Set
        End Property

        Private _pintBlockIndex As Integer
        ''' <summary>
        ''' XmlIgnore leaves the index and the block name at their defaults, 0 and Nothing, after
        ''' loading until a caller sets them.
        ''' </summary>
        <Xml.Serialization.XmlIgnore()> _
        Public Property pintBlockIndex() As Integer
            Get
                Return _pintBlockIndex
            End Get
            Set(ByVal Value As Integer)
                _pintBlockIndex = Value
            End Set
        End Property

        'add 2006/7/2 ====================
        Private _pstrBlockName As String
        <Xml.Serialization.XmlIgnore()> _
        Public Property pstrBlockName() As String
            Get
                Return _pstrBlockName
            End Get
            Set(ByVal Value As String)
                _pstrBlockName = Value
            End Set
        End Property

        Public MustOverride ReadOnly Property GetHTMLLayoutBlock(ByVal vstrTab As String, _
                                                            ByVal vblnPreview As Boolean) As String

        Public MustOverride ReadOnly Property GetHTMLPrintLayoutBlock(ByVal vstrTab As String, _
                                                            ByVal vblnPreview As Boolean) As String

        Public MustOverride ReadOnly Property GetHTMLPdfLayoutBlock(ByVal vstrTab As String, _
                                                            ByVal vblnPreview As Boolean) As String 'add 2007.6.21
        'add 2007.7.13
        Public MustOverride ReadOnly Property GetHTMLPdfLayoutBlock(ByVal vstrTab As String, _
                               ByVal vblnPreview As Boolean, ByVal vintBlockNumber As Integer) As String

        'add 2006/6/14
        <Xml.Serialization.XmlIgnore()> _
        Public Overridable Property pstrTableName(Optional ByVal vobjForm As AdvFormEditor.Entity.Base.clsForm = Nothing) As String
            Get
                Return _pstrTableName
            End Get
            Set(ByVal Value As String)
                _pstrTableName = Value
            End Set
        End Property

        '追加 2006/6/8
        <Xml.Serialization.XmlIgnore()> _
        Public Property pobjColumn() As AdvFormEditor.Entity.Line.clsLineCtrlBase()
            Get
                ' Returns the same array reference as pobjLine, so a change made through either is
                ' seen through the other.
                Return _pobjLine
            End Get
            Set(ByVal Value As AdvFormEditor.Entity.Line.clsLineCtrlBase())
                _pobjLine = Value
            End Set
        End Property

        'add 2006/6/14
        <Xml.Serialization.XmlArrayItem(GetType(AdvFormEditor.Entity.Line.clsMultiLineCtrl))>
        <Xml.Serialization.XmlArrayItem(GetType(AdvFormEditor.Entity.Line.clsLineCtrlDummy))>
        <Xml.Serialization.XmlArrayItem(GetType(AdvFormEditor.Entity.Line.clsColumnCtrl))>
        Public Property pobjLine() As AdvFormEditor.Entity.Line.clsLineCtrlBase()
            Get
                Return _pobjLine

            End Get
            Set(ByVal Value As AdvFormEditor.Entity.Line.clsLineCtrlBase())
                _pobjLine = Value
            End Set
        End Property

    End Class

End Namespace
