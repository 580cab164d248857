' Defines the control entity base types that the form editor serializes to XML and renders as
' HTML. clsCtrlBase builds HTML IDs from pstrID, the block type and an optional detail line
' number. Concrete controls override its abstract layout and registration HTML properties, while
' the print and PDF variants return an empty string unless overridden. The parent block, and for
' radio buttons the parent radio group, are found by scanning pobjAdvForm.GetControls(False) for
' the wrapping clsControl by reference, and the result is cached once found. clsCtrlInputBase only
' registers the input control types for XML serialization.
Imports FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess
Imports clsDefinition
#Region " AdvFormEditor namespace "
Namespace Entity.Control
#Region " Base class "

    ''' <summary>
    ''' コントロールの基本クラス
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    <System.Xml.Serialization.XmlInclude(GetType(clsCtrlInputBase))> _
    <System.Xml.Serialization.XmlInclude(GetType(clsCtrlRadio))> _
    <System.Xml.Serialization.XmlInclude(GetType(clsCtrlDummy))> _
    <System.Xml.Serialization.XmlInclude(GetType(clsCtrlLabel))> _
    <System.Xml.Serialization.XmlInclude(GetType(clsCtrlDrop))> _
    Public MustInherit Class clsCtrlBase
        ''' <summary>
        ''' Prefix for label-style element IDs; pstrPreFixForeID and pstrPreFixBackID put it in
        ''' front of the control's HTML ID.
        ''' </summary>
        Protected Const PREFIX_LABEL_ID As String = "lbl"
        Protected Const SUFFIX_DATE_HIDDEN_ID As String = "_result"
        Protected Const PREFIX_BUTTON_ID As String = "cmd"

        ''' <summary>
        ''' Column type reported for the control: varcharType unless a derived control overrides it.
        ''' </summary>
        Public Overridable ReadOnly Property penumColumnTypeName() As ColumnType
            Get
                Return ColumnType.varcharType
            End Get
        End Property

        ''' <summary>
        ''' プレフィックス:前景が設定されている場合、HTML ID にて設定されます。
        ''' </summary>
        ''' <value>文字列</value>
        ''' <returns>文字列</returns>
        ''' <remarks></remarks>
        Default Public ReadOnly Property pstrPreFixForeID(ByVal venumBlockType As enumBlockType _
                                                                      , ByVal vintDetailLine As Integer?) As String
            Get
                Return PREFIX_LABEL_ID & mGetHTMLControlID(venumBlockType, vintDetailLine) & "_Fore"
            End Get
        End Property

        ''' <summary>
        ''' プレフィックス:背景が設定されている場合、HTML ID にて設定されます。
        ''' </summary>
        ''' <value>文字列</value>
        ''' <returns>文字列</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property pstrPreFixBackID(ByVal venumBlockType As enumBlockType _
                                                                , ByVal vintDetailLine As Integer?) As String
            Get
                ' Same pattern as the fore ID with "_Back", so pstrID "txt1" in a MultiLineBlock
                ' gives "lbltxt1_Back" whatever the line number.
                Return PREFIX_LABEL_ID & mGetHTMLControlID(venumBlockType, vintDetailLine) & "_Back"
            End Get
        End Property

        ''' <summary>
        ''' コントロールに対する HTML つまり、IHTML の場合は
        ''' input type="text" 以下のソース抜き
        ''' X,クラスID　のみのタグを追加する
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public MustOverride ReadOnly Property GetHTMLLayoutControl(ByVal vstrTab As String _
        , ByVal vblnPreview As Boolean _
        , ByVal venumBlockType As enumBlockType, ByVal vintDetailLine As Integer?) As String

        ''' <summary>
        ''' Each control supplies its own rows for the registration information page;
        ''' clsItemBase.GetRegistInfoHTML nests this output inside a hidden detail table.
        ''' </summary>
        Public MustOverride ReadOnly Property GETRegistInfoHTML(ByVal vstrTab As String _
        , ByVal vobjForm As Base.clsForm) As String

        ''' <summary>
        ''' The default print layout is an empty string, so a control that doesn't override it adds
        ''' nothing to print output.
        ''' </summary>
        Public Overridable ReadOnly Property GetHTMLPrintLayoutControl(ByVal vstrTab As String _
       , ByVal vblnPreview As Boolean _
       , ByVal venumBlockType As enumBlockType, ByVal vintDetailLine As Integer?) As String
            Get
                Dim strHTML As New System.Text.StringBuilder
                Return strHTML.ToString
            End Get
        End Property

        ''' <summary>
        ''' コントロールに対する HTML つまり、IHTML の場合は
        ''' input type="text" 以下のソース抜き
        ''' X,クラスID　のみのタグを追加する
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable ReadOnly Property GetHTMLPdfLayoutControl(ByVal vstrTab As String _
        , ByVal vblnPreview As Boolean _
        , ByVal venumBlockType As enumBlockType, ByVal vintDetailLine As Integer?) As String
            Get
                ' As with print, a control without an override contributes an empty string to PDF
                ' output.
                Dim strHTML As New System.Text.StringBuilder
                Return strHTML.ToString
            End Get
        End Property

        ''' <summary>
        ''' IDフィールドです
        ''' </summary>
        ''' <remarks></remarks>
        Public Overridable Property pstrID() As String

        ''' <summary>
        ''' タイトルです
        ''' </summary>
        ''' <remarks></remarks>
        Public Overridable Property pstrTitle() As String

        ''' <summary>
        ''' 書込みフィールドです
        ''' </summary>
        ''' <remarks></remarks>
        Public Property pstrRW() As String
        ''' <summary>
        ''' 前景色(フォント)フィールドです
        ''' </summary>
        ''' <remarks></remarks>
        Public Property pstrPreFixFore() As String

        ''' <summary>
        ''' 背景色フィールドです
        ''' </summary>
        ''' <remarks></remarks>
        Public Overridable Property pstrPreFixBack() As String

        ''' <summary>
        ''' Cache for pobjParentBlock; it stays Nothing until a search succeeds, so an unsuccessful
        ''' search runs again on the next read.
        ''' </summary>
        Private _pobjParentBlock As Block.clsBlockCtrl = Nothing
        Public ReadOnly Property pobjParentBlock() As Block.clsBlockCtrl
            Get
                If _pobjParentBlock Is Nothing Then
                    ' Looks through every control of pobjAdvForm for the clsControl wrapper whose
                    ' pobjCtrl is this very instance (reference comparison), and takes the parent
                    ' block of the first match.
                    Dim aobjSearchControl = pobjAdvForm.GetControls(False)
                    Dim aobjResult1 = From objControl As clsControl In aobjSearchControl _
                                         Where objControl.pobjCtrl Is Me
                    Dim aobjResult As clsControl()

                    aobjResult = aobjResult1.ToArray
                    If aobjResult.Length > 0 Then
                        _pobjParentBlock = aobjResult(0).pobjParentBlock
                    Else
                        ' When no wrapper holds this instance, the search falls back to the form's
                        ' DetailSum controls and uses the parent block of the first one the query
                        ' yields; with none, the cache stays Nothing.
                        Dim aobjResult2 = From objControl As clsControl In aobjSearchControl _
                                                                Where objControl.pshtType = enumControlType.DetailSum

                        Dim aobjResult3 = From objControl As clsControl In aobjResult2.ToArray _
                        Where DirectCast(objControl.pobjCtrl, clsCtrlDetailTally).pstrSumColumn = DirectCast(objControl.pobjCtrl, clsCtrlDetailTally).pstrSumColumn

                        If aobjResult3.Count > 0 Then
                            _pobjParentBlock = aobjResult3.ToArray(0).pobjParentBlock
                        End If
                    End If
                End If

                Return _pobjParentBlock
            End Get
        End Property

        ''' <summary>
        ''' ブロックタイプと行数によってコントロールのHTML IDを生成する
        ''' </summary>
        ''' <param name="venumBlockType">ブロックタイプ</param>
        ''' <param name="vintDetailLine">行数</param>
        ''' <returns>生成されたHTML ID</returns>
        ''' <remarks></remarks>
        Public Function mGetHTMLControlID(ByVal venumBlockType As enumBlockType _
                                        , ByVal vintDetailLine As Integer?) As String
            ' A missing line number returns plain pstrID for every block type, so the DetailBlock
            ' branch below always has a value to append.
            If vintDetailLine Is Nothing Then Return pstrID
            'コントロールHTML ID 設定
            Select Case venumBlockType
                Case enumBlockType.MultiLineBlock
                    mGetHTMLControlID = pstrID
                Case enumBlockType.DetailBlock
                    mGetHTMLControlID = pstrID + "_" + IIf(vintDetailLine Is Nothing, "", vintDetailLine.ToString)
                ' Any other block type with a line number returns the function's unassigned
                ' result, Nothing.
                Case Else
                    Return mGetHTMLControlID
            End Select
        End Function
    End Class
    ''' <summary>
    ''' 入力コントロールの基本クラス
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    <System.Xml.Serialization.XmlInclude(GetType(clsCtrlTextBox))> _
    <System.Xml.Serialization.XmlInclude(GetType(clsCtrlTextArea))> _
    <System.Xml.Serialization.XmlInclude(GetType(clsCtrlDate))> _
    <System.Xml.Serialization.XmlInclude(GetType(clsCtrlCheck))> _
    <System.Xml.Serialization.XmlInclude(GetType(clsCtrlRadioGroup))> _
    <System.Xml.Serialization.XmlInclude(GetType(clsCtrlCalc))> _
    <System.Xml.Serialization.XmlInclude(GetType(clsCtrlJobNo))> _
    <System.Xml.Serialization.XmlInclude(GetType(clsCtrlRouteFinder))> _
    <System.Xml.Serialization.XmlInclude(GetType(clsCtrlMasterRefer))> _
    <System.Xml.Serialization.XmlInclude(GetType(clsCtrlDetailTally))> _
    <System.Xml.Serialization.XmlInclude(GetType(clsCtrlDetailCalc))> _
    <System.Xml.Serialization.XmlInclude(GetType(clsCtrlDMAttribute))> _
    <System.Xml.Serialization.XmlInclude(GetType(clsCtrlReference))> _
    Public MustInherit Class clsCtrlInputBase : Inherits clsCtrlBase

    End Class
    ''' <summary>
    ''' One radio option; it holds no link to its group but finds the clsCtrlRadioGroup whose
    ''' pobjRadio array contains it, and derives its position and HTML ID from that group.
    ''' </summary>
    <Serializable()> _
    Public Class clsCtrlRadio
        Private _pstrRadioKeyID As String
        Public Property pstrRadioKeyID() As String
            Get
                Return _pstrRadioKeyID
            End Get
            Set(ByVal Value As String)
                _pstrRadioKeyID = Value
            End Set
        End Property

        Private _pstrPreFixBack As String
        Public Property pstrPreFixBack() As String
            Get
                Return _pstrPreFixBack
            End Get
            Set(ByVal Value As String)
                _pstrPreFixBack = Value
            End Set
        End Property

        Private _pshtInitial As Short
        Public Property pshtInitial() As Short
            Get
                Return _pshtInitial
            End Get
            Set(ByVal Value As Short)
                _pshtInitial = Value
            End Set
        End Property

        Private _pblnCarriageReturn As Boolean
        Public Property pblnCarriageReturn() As Boolean
            Get
                Return _pblnCarriageReturn
            End Get
            Set(ByVal Value As Boolean)
                _pblnCarriageReturn = Value
            End Set
        End Property

        '親ラジオコントロールID
        Private _pobjParentRadioGroup As clsControl
        ''' <summary>
        ''' Found through GetParentRadioGroup against pobjAdvForm and cached; while no group is
        ''' found the search repeats on each read, and pintRadioNumber and pstrRadioHTMLID need a
        ''' group to be found.
        ''' </summary>
        Public ReadOnly Property pobjParentRadioGroup() As clsControl
            Get
                If _pobjParentRadioGroup Is Nothing Then
                    _pobjParentRadioGroup = GetParentRadioGroup(pobjAdvForm, Me)
                End If
                Return _pobjParentRadioGroup
            End Get
        End Property

        Public ReadOnly Property pintRadioNumber() As Integer
            Get
                ' Zero-based position of this instance in the group's pobjRadio array, matched by
                ' reference; -1 when the array doesn't contain it.
                Return Array.IndexOf(DirectCast(pobjParentRadioGroup.pobjCtrl, clsCtrlRadioGroup).pobjRadio, Me)
            End Get
        End Property

        Public ReadOnly Property pstrRadioHTMLID() As String
            Get
                ' Example: group control ID "rdo" and radio number 2 give "rdo002" in a multi-line
                ' block and "rdo{0}002" in a detail block, where {0} stays in the string as a
                ' placeholder; other block types give Nothing.
                Select Case pobjParentRadioGroup.pobjParentBlock.penumBlockType
                    Case enumBlockType.MultiLineBlock
                        Return pobjParentRadioGroup.pobjCtrl.pstrID & String.Format("{0:000}", pintRadioNumber)
                    Case enumBlockType.DetailBlock
                        Return pobjParentRadioGroup.pobjCtrl.pstrID & "{0}" & String.Format("{0:000}", pintRadioNumber)

                    Case Else
                        Return Nothing
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Parameterless constructor, also the one XmlSerializer needs; it assigns a new
        ''' clsAdvFormControl to pobjFormController and starts the option in the unknown check
        ''' state.
        ''' </summary>
        Sub New()
            pobjFormController = New AdvFormEditor.Logic.FormCtrl.clsAdvFormControl
            pshtInitial = ControlCheckStatus.enumUnkown
            pstrPreFixBack = "ラジオボタン"

            pblnCarriageReturn = False
        End Sub


        ''' <summary>
        ''' Numbered option: vshtNum 3 gives the label "選択3" and key ID "3"; pshtInitial keeps the
        ''' Short default 0 here.
        ''' </summary>
        Sub New(ByVal vshtNum As Short)
            pstrPreFixBack = "選択" + vshtNum.ToString
            pblnCarriageReturn = False
            pstrRadioKeyID = vshtNum.ToString
        End Sub

        ''' <summary>
        ''' Scans every RadioButtonControl wrapper in the form and returns the first whose group's
        ''' pobjRadio array holds vobjTargetCtrl by reference, or Nothing when no group holds it.
        ''' </summary>
        Public Shared Function GetParentRadioGroup(ByVal vobjSearchForm As Base.clsForm _
                         , ByVal vobjTargetCtrl As clsCtrlRadio) As clsControl
            Dim aobjSearchControl = vobjSearchForm.GetControls(False)
            Dim aobjResult = From objControl As clsControl In aobjSearchControl _
                                    Where objControl.pshtType = enumControlType.RadioButtonControl

            For Each objControl In aobjResult.ToArray
                Dim objRadioGroup = DirectCast(objControl.pobjCtrl, clsCtrlRadioGroup)
                Dim aobjResult2 = From objRadio As clsCtrlRadio In objRadioGroup.pobjRadio
                                  Where objRadio Is vobjTargetCtrl

                If aobjResult2.Any Then
                    Return objControl
                End If
            Next

            Return Nothing
        End Function

    End Class
#End Region
End Namespace
#End Region
