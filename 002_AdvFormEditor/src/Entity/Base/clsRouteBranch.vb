' Describes one condition of a route branch: a branch number, the tag whose value is compared, the
' value to compare with, and a numeric condition code with its display text. All of these are
' exposed for the property grid and for XML serialization under fixed element names. The condition
' text is derived from the code on every read.
Imports System
Imports System.ComponentModel
Imports AdvFormEditor.Common.Definition
Imports AdvFormEditor.Logic.FormControl
Imports System.Xml.Serialization
Namespace Entity.Base
''' <summary>
''' ルート分岐情報管理クラス（clsFieldRouteBranch：clsRouteBranch）
''' </summary>
''' <remarks></remarks>

<Serializable()> _
<XmlRoot("clsRouteBranch")> _
<TypeConverter(GetType(PropertyDisplayConverter))> _
Public Class clsRouteBranch

    ''' <summary>分岐番号</summary>
    Private _pshtIndexNo As Short


    ''' <summary>条件比較タグ名</summary>
    Private _pstrTagName As String

    ''' <summary>条件比較値</summary>
    Private _pstrValue As String

    ''' <summary>条件コード</summary>
    Private _pshtCondition As Short = -1

    ''' <summary>条件名称</summary>
    Private _pstrCondition As String


    ''' <summary>
    ''' 分岐番号へアクセスするプロパティ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlElement("pshtIndexNo")> _
    <Category("申請フォーム")> _
    <PropertyDisplayName("分岐番号")> _
    Public Property pshtIndexNo() As Short
        Get
            ' Assigning to the property name sets the getter's return value, the same as Return.
            pshtIndexNo = _pshtIndexNo
        End Get
        Set(ByVal Value As Short)
            _pshtIndexNo = Value
        End Set
    End Property


    ''' <summary>
    ''' 条件比較タグ名へアクセスするプロパティ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlElement("pstrTagName")> _
    <Category("申請フォーム")> _
    <PropertyDisplayName("条件比較タグ名")> _
    Public Property pstrTagName() As String
        Get
            pstrTagName = _pstrTagName
        End Get
        Set(ByVal Value As String)
            _pstrTagName = Value
        End Set
    End Property


    ''' <summary>
    ''' 条件比較値へアクセスするプロパティ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlElement("pstrValue")> _
    <Category("申請フォーム")> _
    <PropertyDisplayName("条件比較値")> _
    Public Property pstrValue() As String
        Get
            pstrValue = _pstrValue
        End Get
        Set(ByVal Value As String)
            _pstrValue = Value
        End Set
    End Property

    ''' <summary>
    ''' 条件コードへアクセスするプロパティ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlElement("pshtCondition")> _
    <Category("申請フォーム")> _
    <PropertyDisplayName("条件")> _
    Public Property pshtCondition() As Short
        Get
            ' The code starts at -1, so a new branch has no condition and its text reads as empty.
            pshtCondition = _pshtCondition
        End Get
        Set(ByVal Value As Short)
            _pshtCondition = Value
        End Set
    End Property

    ''' <summary>
    ''' 条件名称へアクセスするプロパティ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlElement("pstrCondition")> _
    <Category("申請フォーム")> _
    <PropertyDisplayName("条件文字")> _
    Public Property pstrCondition() As String
        Get

            ' The display text comes from the code: 0 means equal, 1 at least, 2 at most, 3
            ' checked, and 4 not checked.
            Select Case _pshtCondition
                Case 1
                    _pstrCondition = "以上"
                Case 2
                    _pstrCondition = "以下"
                Case 0
                    _pstrCondition = "等しい"
                Case 3
                    _pstrCondition = "チェックされている"
                Case 4
                    _pstrCondition = "チェックされていない"
                Case Else
                    ' The default -1, or any code outside 0 to 4, gives an empty text.
                    _pstrCondition = ""

            End Select
            ' The rebuilt text is also written back to the field, so the field always matches the
            ' last read.
            Return _pstrCondition
        End Get
        Set(ByVal Value As String)
            ' A value set here only lasts until the next read, because the getter rebuilds the
            ' text from pshtCondition. For example, setting the text while the code is 2 still
            ' reads back as the at-most text.
            _pstrCondition = Value
        End Set
    End Property

End Class
End Namespace
