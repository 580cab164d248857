' Holds branch-condition settings that are edited in the property grid and stored as XML.
' clsAdvBranchData is one condition: a control name and type, a comparison value, a numeric
' condition code with derived text, and a maximum length. clsAdvBranchKeyData groups a list of
' these under a key name and a stage, and clones itself by a serializer round trip.
' clsAdvColmnInfo maps an item name to column and sub-column names, and has a shared lookup by
' item name. pshtRdoIndex finds a radio button's position by searching the form's controls.
Option Explicit On

Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports AdvFormEditor.Entity

<Serializable()> _
<XmlRoot("clsAdvBranchData")> _
<ComponentModel.TypeConverter(GetType(Logic.FormControl.PropertyDisplayConverter))> _
Public Class clsAdvBranchData

    ''' <summary>分岐番号</summary>
    Private mshtIndexNo As Short

    ''' <summary>コントロール名</summary>
    Private mstrCtrlName As String

    ''' <summary>
    ''' Starts as DummyControl until a real control type is assigned.
    ''' </summary>
    Private mshtCtrlType As Short = basAdvEditCommon.enumControlType.DummyControl

    Private mstrValue As String

    ''' <summary>
    ''' -1 means no condition is chosen; pstrCondition turns it into empty text.
    ''' </summary>
    Private mshtCondition As Short = -1

    Private mstrCondition As String

    Private mintMaxLength As Integer = 0

    <ComponentModel.Category("申請フォーム")> _
    <Logic.FormControl.PropertyDisplayName("分岐番号")> _
    <XmlElement("pshtIndexNo")> _
    Public Property pshtIndexNo() As Short
        Get
            Return Me.mshtIndexNo
        End Get
        Set(ByVal Value As Short)
            Me.mshtIndexNo = Value
        End Set
    End Property

    ''' <summary>コントロール名</summary>
    <XmlElement("pstrCtrlName")> _
    <Logic.FormControl.PropertyDisplayName("分岐コントロール名")> _
    <ComponentModel.Category("申請フォーム")> _
    Public Property pstrCtrlName() As String
        Get
            Return Me.mstrCtrlName
        End Get
        Set(ByVal Value As String)
            Me.mstrCtrlName = Value
        End Set
    End Property

    <ComponentModel.Category("申請フォーム")> _
    <Logic.FormControl.PropertyDisplayName("分岐コントロールタイプ")> _
    <XmlElement("pshtCtrlType")> _
    Public Property pshtCtrlType() As Short
        Get
            Return Me.mshtCtrlType
        End Get
        Set(ByVal Value As Short)
            mshtCtrlType = Value
        End Set
    End Property

    <XmlElement("pshtRdoIndex")> _
    <ComponentModel.Category("申請フォーム")> _
    <Logic.FormControl.PropertyDisplayName("分岐ラジオインデックス")> _
    Public ReadOnly Property pshtRdoIndex( _
                Optional ByVal vobjForm As Control.clsControl = Nothing) As Short
        Get
            ' The passed object is used if given, otherwise the global form. It is cast to
            ' clsForm, so passing a control that is not a form fails the cast.
            Dim objForm As Base.clsForm = CType(IIf(vobjForm Is Nothing, basAdvEditCommon.pobjAdvForm, vobjForm), _
                                                Base.clsForm)
            If Me.pshtCtrlType = basAdvEditCommon.enumControlType.RadioButtonControl Then
                ' For radio branches, pstrCtrlName holds two keys separated by a comma. For "A,B",
                ' A selects the radio group by pstrCtrlKeyID and B selects the button by
                ' pstrRadioKeyID.
                Dim aControlID() As String = _
                CType(Me.pstrCtrlName, String).Split(","c)
                Dim objControl As Control.clsControl
                ' ToArray(0) throws when no control has the first key.
                objControl = objForm.GetControls(False).Where(Function(ctrl) ctrl.pstrCtrlKeyID = aControlID(0)).ToArray(0)

                Dim objRadio As Control.clsCtrlRadioGroup = CType(objControl.pobjCtrl, Control.clsCtrlRadioGroup)
                Dim intIdx As Integer
                ' The search starts at 1, so the returned position is 1-based. If no button
                ' matches, the getter ends without a Return and yields 0.
                For intIdx = 1 To UBound(objRadio.pobjRadio)
                    If objRadio.pobjRadio(intIdx).pstrRadioKeyID = aControlID(1) Then
                        Return CType(intIdx, Short)
                    End If
                Next intIdx
            Else
                Return 0      '_SelectedIndexを持ったコントロールがPdmにないため
            End If
        End Get
    End Property


    ''' <summary>分岐条件比較値</summary>
    <Logic.FormControl.PropertyDisplayName("分岐条件比較値")> _
    <XmlElement("pstrValue")> _
    <ComponentModel.Category("申請フォーム")> _
    Public Property pstrValue() As String
        Get
            Return Me.mstrValue
        End Get
        Set(ByVal Value As String)
            Me.mstrValue = Value
        End Set
    End Property

    ''' <summary>分岐条件（+-0）</summary>
    <Logic.FormControl.PropertyDisplayName("分岐条件")> _
    <XmlElement("pshtCondition")> _
    <ComponentModel.Category("申請フォーム")> _
    Public Property pshtCondition() As Short
        Get
            Return Me.mshtCondition
        End Get
        Set(ByVal Value As Short)
            Me.mshtCondition = Value
        End Set
    End Property

    ''' <summary>分岐条件（文字列）</summary>
    <XmlElement("pstrCondition")> _
    <Logic.FormControl.PropertyDisplayName("分岐条件文字")> _
    <ComponentModel.Category("申請フォーム")> _
    Public Property pstrCondition() As String
        Get
            '空欄時は-1
            Select Case mshtCondition
                Case 1                              '<実行条件>以上指定時
                    mstrCondition = "以上"
                Case 2                              '<実行条件>以下指定時
                    mstrCondition = "以下"
                Case 0                              '<実行条件>等しい指定時
                    mstrCondition = "等しい"
                Case 3                              '<実行条件>チェックされている指定時
                    mstrCondition = "チェックされている"
                Case 4                              '<実行条件>チェックされていない指定時
                    mstrCondition = "チェックされていない"
                Case Else
                    mstrCondition = ""
            End Select

            Return mstrCondition
        End Get
        Set(ByVal Value As String)
            ' A value stored here, for example during deserialization, is replaced by the getter
            ' on its next read, so the text always follows pshtCondition.
            Me.mstrCondition = Value
        End Set
    End Property

    <Logic.FormControl.PropertyDisplayName("分岐条件最大長")> _
    <XmlElement("pintMaxLength")> _
    <ComponentModel.Category("申請フォーム")> _
    Public Property pintMaxLength() As Integer
        Get
            Return Me.mintMaxLength
        End Get
        Set(ByVal Value As Integer)
            Me.mintMaxLength = Value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

End Class

<Serializable()> _
<XmlRoot("clsAdvBranchKeyData")> _
<ComponentModel.TypeConverter(GetType(Logic.FormControl.PropertyDisplayConverter))> _
Public Class clsAdvBranchKeyData

    Private _pstrKeyName As String

    Private _pstrBranchStage As String

    ''' <summary>
    ''' Starts as an empty list, so a new instance can take conditions at once. The setter may still
    ''' replace the list with Nothing.
    ''' </summary>
    Private _paobjBranchData As New Generic.List(Of clsAdvBranchData)

    <ComponentModel.Category("申請フォーム")> _
    <XmlElement("pstrKeyName")> _
    <Logic.FormControl.PropertyDisplayName("分岐条件データキー名")> _
    Public Property pstrKeyName() As String
        Get
            Return Me._pstrKeyName
        End Get
        Set(ByVal value As String)
            Me._pstrKeyName = value
        End Set
    End Property

    <ComponentModel.Category("申請フォーム")> _
    <Logic.FormControl.PropertyDisplayName("分岐実行ステージ")> _
    <XmlElement("pstrBranchStage")> _
    Public Property pstrBranchStage() As String
        Get
            Return Me._pstrBranchStage
        End Get
        Set(ByVal value As String)
            Me._pstrBranchStage = value
        End Set
    End Property

    <ComponentModel.Category("申請フォーム")> _
    <Logic.FormControl.PropertyDisplayName("分岐条件データ配列")> _
    <XmlElement("paobjBranchData")> _
    Public Property paobjBranchData() As Generic.List(Of clsAdvBranchData)
        Get
            Return Me._paobjBranchData
        End Get
        Set(ByVal value As Generic.List(Of clsAdvBranchData))
            Me._paobjBranchData = value
        End Set
    End Property

    Public Function Clone() As clsAdvBranchKeyData

        Dim objSerialize As New Logic.FormCommon.clsSerializer
        ' The copy is made by serializing into a memory stream and deserializing it again.
        Dim ms As MemoryStream = Logic.FormCommon.clsSerializer.SerializeAdvBranchKeyData(Me)
        Return Logic.FormCommon.clsSerializer.DeSerializeAdvBranchKeyData(ms)


    End Function

End Class

<Serializable()> _
<ComponentModel.TypeConverter(GetType(Logic.FormControl.PropertyDisplayConverter))> _
<XmlRoot("clsAdvColmnInfo")> _
Public Class clsAdvColmnInfo


    ''' <summary>項目取得時の項目名を格納</summary>
    Private _pstrItemName As String

    ''' <summary>項目取得フォームのカラム名を格納</summary>
    Private _pstrColmnName As String

    ''' <summary>項目取得時のサブフォームカラム名</summary>
    Private _pstrSubColmnName As String = Nothing

    <ComponentModel.Category("申請フォーム")> _
    <XmlElement("pstrItemName")> _
    <Logic.FormControl.PropertyDisplayName("カラムセット項目名")> _
    Public Property pstrItemName() As String
        Get
            Return _pstrItemName
        End Get
        Set(ByVal value As String)
            _pstrItemName = value
        End Set
    End Property

    <XmlElement("pstrColmnName")> _
    <ComponentModel.Category("申請フォーム")> _
    <Logic.FormControl.PropertyDisplayName("カラムセットカラム名")> _
    Public Property pstrColmnName() As String
        Get
            ' Nothing is returned as "", so callers never see Nothing. Because IIf returns Object,
            ' the result is converted back to String on return.
            Return IIf(_pstrColmnName Is Nothing, "", _pstrColmnName)
        End Get
        Set(ByVal value As String)
            _pstrColmnName = value
        End Set
    End Property

    <XmlElement("pstrSubColmnName")> _
    <ComponentModel.Category("申請フォーム")> _
    <Logic.FormControl.PropertyDisplayName("カラムセットサブカラム名")> _
    Public Property pstrSubColmnName() As String
        Get
            ' Same mapping as the column name: an unset sub-column name reads as "".
            Return IIf(_pstrSubColmnName Is Nothing, "", _pstrSubColmnName)
        End Get
        Set(ByVal value As String)
            _pstrSubColmnName = value
        End Set
    End Property

    Public Shared Function mGetSearchItem(ByVal aobjArrayList As ArrayList, _
                                           ByVal vstrTargetControlID As String) As clsAdvColmnInfo

        Try
            ' Each element is cast to clsAdvColmnInfo, so an element of another type in the list
            ' throws. Matching is on pstrItemName.
            Dim objItem = From OneItem As clsAdvColmnInfo In aobjArrayList.Cast(Of Object)() _
                          Where OneItem.pstrItemName = vstrTargetControlID

            ' Only the first match is returned, and ToArray(0) throws when nothing matches, so a
            ' missing name ends in an exception rather than Nothing.
            Return objItem.ToArray(0)
        Catch ex As Exception
            Throw ex
        End Try

    End Function
End Class
