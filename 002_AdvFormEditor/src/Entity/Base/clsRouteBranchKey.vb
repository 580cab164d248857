' Groups route branches under one key: the key name, the stage where branching runs, and two
' untyped ArrayLists holding branch conditions and saved branch data. These are exposed for the
' property grid and XML serialization. Both lists are created with the instance, so they start
' empty rather than Nothing, though a setter may later store Nothing in their place.
Imports System
Imports System.ComponentModel
Imports AdvFormEditor.Common.Definition
Imports AdvFormEditor.Logic.FormControl
Imports System.Xml.Serialization

Namespace Entity.Base
''' <summary>
''' ルート分岐キー管理クラス（clsFieldRouteBranchKey：clsRouteBranchKey）
''' </summary>
''' <remarks></remarks>
<Serializable()> _
<XmlRoot("clsRouteBranchKey")> _
<TypeConverter(GetType(PropertyDisplayConverter))> _
Public Class clsRouteBranchKey

    ''' <summary>分岐キー名</summary>
    Private _pstrKeyName As String

    ''' <summary> 分岐処理実行ステージ </summary>
    Private _pstrBranchStage As String

    ''' <summary> 分岐条件配列 </summary>
    Private _paobjBranchData As New ArrayList

    ''' <summary> 分岐データ配列(E-START終　同じく) </summary>
    Private _paobjSaveBranchData As New ArrayList

    ''' <summary>
    ''' 分岐キー名へアクセスするプロパティ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlElement("pstrKeyName")> _
    <Category("申請フォーム")> _
    <PropertyDisplayName("分岐条件キー名")> _
    Public Property pstrKeyName() As String
        Get
            pstrKeyName = _pstrKeyName
        End Get
        Set(ByVal Value As String)
            _pstrKeyName = Value
        End Set
    End Property


    ''' <summary>
    ''' 分岐処理実行ステージへアクセスするプロパティ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlElement("pstrBranchStage")> _
    <Category("申請フォーム")> _
    <PropertyDisplayName("分岐処理実行ステージ")> _
    Public Property pstrBranchStage() As String
        Get
            ' Stage text is returned as stored; it stays Nothing until it is set.
            Return _pstrBranchStage
        End Get
        Set(ByVal Value As String)
            _pstrBranchStage = Value
        End Set
    End Property

    ''' <summary>
    ''' 分岐条件配列へアクセスするプロパティ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlElement("paobjBranchData")> _
    <Category("申請フォーム")> _
    <PropertyDisplayName("分岐条件配列")> _
    Public Property paobjBranchData() As ArrayList
        Get
            ' The getter hands out the stored list itself, so items a caller adds or removes
            ' change this object directly.
            paobjBranchData = _paobjBranchData
        End Get
        Set(ByVal Value As ArrayList)
            ' The setter replaces the reference without copying, so the caller and this object
            ' then share one list.
            _paobjBranchData = Value
        End Set
    End Property

    ''' <summary>
    ''' 分岐データ配列へアクセスするプロパティ（E-START終　同じく）
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlElement("paobjSaveBranchData")> _
    <Category("申請フォーム")> _
    <PropertyDisplayName("分岐データ配列")> _
    Public Property paobjSaveBranchData() As ArrayList
        Get
            paobjSaveBranchData = _paobjSaveBranchData
        End Get
        Set(ByVal Value As ArrayList)
            ' Like paobjBranchData, this keeps the caller's list instance rather than a copy.
            _paobjSaveBranchData = Value
        End Set
    End Property

End Class
End Namespace
