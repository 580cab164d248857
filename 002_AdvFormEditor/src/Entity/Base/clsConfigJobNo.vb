' Holds the settings for issuing a draft number: text placed before and after it, its digit count
' and a timing code. Each is exposed as a property that the property grid groups under one
' category and that XML serialization writes under a fixed element name. XmlSerializer builds
' instances through the parameterless constructor, so elements missing from the XML keep the
' constructor's defaults.
Imports System
Imports System.ComponentModel
Imports AdvFormEditor.Common.Definition
Imports AdvFormEditor.Logic.FormControl
Imports System.Xml.Serialization

Namespace Entity.Base
''' <summary>
''' 起案番号管理クラス（clsFieldConfigJobNo：clsConfigJobNo）
''' </summary>
''' <remarks>
''' </remarks>
<Serializable()> _
<TypeConverter(GetType(PropertyDisplayConverter))> _
<XmlRoot("clsConfigJobNo")> _
Public Class clsConfigJobNo

    ''' <summary>接頭語</summary>
    Private _pstrPrefixBefore As String

    ''' <summary>接尾語</summary>
    Private _pstrPrefixAfter As String

    ''' <summary>桁数</summary>
    Private _pshtFigure As Short

    ''' <summary>起案番号発行タイミング</summary>
    Private _pshtGetJobNoTiming As Short

    ''' <summary>接頭語へアクセスするプロパティ</summary>
    <XmlElement("pstrPrefixBefore")> _
    <Category("起案番号設定")> _
    <PropertyDisplayName("接頭語")> _
    Public Property pstrPrefixBefore() As String
        Get
            ' Returns the stored text unchanged; no digit count or timing is applied here.
            Return _pstrPrefixBefore
        End Get
        Set(ByVal Value As String)
            _pstrPrefixBefore = Value
        End Set
    End Property

    ''' <summary>接尾語へアクセスするプロパティ</summary>
    <XmlElement("pstrPrefixAfter")> _
    <Category("起案番号設定")> _
    <PropertyDisplayName("接尾語")> _
    Public Property pstrPrefixAfter() As String
        Get
            Return _pstrPrefixAfter
        End Get
        Set(ByVal Value As String)
            _pstrPrefixAfter = Value
        End Set
    End Property

    ''' <summary>桁数</summary>
    <XmlElement("pshtFigure")> _
    <Category("起案番号設定")> _
    <PropertyDisplayName("桁数")> _
    Public Property pshtFigure() As Short
        Get
            Return _pshtFigure
        End Get
        Set(ByVal Value As Short)
            ' The setter takes any Short as given, including zero or negative values; no range is
            ' enforced.
            _pshtFigure = Value
        End Set
    End Property

    ''' <summary>起案番号発行タイミング条件</summary>
    <XmlElement("pshtGetJobNoTiming")> _
    <Category("起案番号設定")> _
    <PropertyDisplayName("タイミング")> _
    Public Property pshtGetJobNoTiming() As Short
        Get
            Return _pshtGetJobNoTiming
        End Get
        Set(ByVal Value As Short)
            ' The meaning of each timing code is not fixed here; the value is stored as given.
            _pshtGetJobNoTiming = Value
        End Set
    End Property

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Starting both affixes as empty strings means a new instance returns "" rather than
        ' Nothing from their getters.
        Me._pstrPrefixBefore = ""
        Me._pstrPrefixAfter = ""
        ' Digit count and timing code both start at zero.
        Me._pshtFigure = 0
        Me._pshtGetJobNoTiming = 0
    End Sub
End Class
End Namespace
