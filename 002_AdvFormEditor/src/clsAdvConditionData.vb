Option Explicit On

Imports System.Xml.Serialization

''' <summary>
''' One stage condition: the control it tests and the key name it is shown under.
''' </summary>
<Serializable()> _
<XmlRoot("clsAdvConditionData")> _
<ComponentModel.TypeConverter(GetType(Logic.FormControl.PropertyDisplayConverter))> _
Public Class clsAdvConditionData

    ''' <summary>コントロール名（コントロールID、またはグループID,ラジオボタンID）</summary>
    Private _pstrCtrlName As String

    ''' <summary>キー名</summary>
    Private _pstrKeyName As String

    ''' <summary>
    ''' The XmlElement names match the property names, so the serialized names stay fixed even if a
    ''' property is renamed. PropertyDisplayName gives the grid label that
    ''' PropertyDisplayPropertyDescriptor shows.
    ''' </summary>
    <XmlElement("pstrCtrlName")> _
    <Logic.FormControl.PropertyDisplayName("条件コントロール名")> _
    <ComponentModel.Category("申請フォーム")> _
    Public Property pstrCtrlName() As String
        Get
            Return Me._pstrCtrlName
        End Get
        Set(ByVal value As String)
            ' There is no check on set, so Nothing or an empty name is stored as given.
            Me._pstrCtrlName = value
        End Set
    End Property

    ''' <summary>
    ''' The key name follows the same serialization and display pattern as the control name.
    ''' </summary>
    <XmlElement("pstrKeyName")> _
    <Logic.FormControl.PropertyDisplayName("条件キー名")> _
    <ComponentModel.Category("申請フォーム")> _
    Public Property pstrKeyName() As String
        Get
            Return Me._pstrKeyName
        End Get
        Set(ByVal value As String)
            Me._pstrKeyName = value
        End Set
    End Property

End Class
