Imports AdvFormEditor.Logic.FormCtrl
Imports AdvFormEditor.Entity.Base

Namespace Entity.Control
<Serializable()> _
Partial Public Class clsCtrlRadioGroup
    Inherits clsCtrlInputBase

#Region "メンバー変数定義"
    ''' <summary>
    ''' ラジオボタン個数
    ''' </summary>
    Private _pintRadioKeyIDCount As Integer

    ''' <summary>
    ''' デフォルト値
    ''' </summary>
    Private _pshtInitial As Short

    ''' <summary>
    ''' ラジオボタン設定
    ''' </summary>
    Private _pobjRadio() As clsCtrlRadio
#End Region

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="vstrTitle">ラベル名称</param>
    Public Sub New(ByVal vstrTitle As String)
        ' Only the titled constructor creates a form controller and seeds the options. The
        ' parameterless one leaves the array Nothing, so the array must be assigned before
        ' rendering or UBound throws.
        pobjFormController = New clsAdvFormControl()
        _pintRadioKeyIDCount = 3
        pstrTitle = vstrTitle

        '初期設定(3つ）
        _pshtInitial = 0
        ' ReDim on the unallocated array creates three slots, indexes 0 to 2, and each slot gets a
        ' new radio built with its own index.
        ReDim Preserve _pobjRadio(2)
        _pobjRadio(0) = New clsCtrlRadio(0)
        _pobjRadio(1) = New clsCtrlRadio(1)
        _pobjRadio(2) = New clsCtrlRadio(2)

    End Sub

    Default Public Overloads Overrides ReadOnly Property GetHTMLLayoutControl(ByVal vstrTab As String _
                                                                                          , ByVal vblnPreview As Boolean _
                                                                                                    , ByVal venumBlockType As clsDefinition.enumBlockType _
                                                                                                                                  , ByVal vintDetailLine As Integer?) As String
        Get
            Dim strOut As New System.Text.StringBuilder

            ' The loop starts at index 1, so element 0 is not rendered. With the three default
            ' radios, only radios 1 and 2 are written.
            For intIndex As Integer = 1 To UBound(pobjRadio)
                Dim strName As String
                Dim strRadioID As String
                Dim strValue As String

                ' Every radio shares the control ID as its name, which makes the browser treat
                ' them as one group. Each ID adds a three-digit index, so index 2 gives the
                ' control ID followed by 002.
                strName = mGetHTMLControlID(venumBlockType, vintDetailLine)
                strRadioID = mGetHTMLControlID(venumBlockType, vintDetailLine) & String.Format("{0:000}", intIndex)
                strValue = pobjRadio(intIndex).pstrPreFixBack

                ' A radio flagged for carriage return is preceded by a line break.
                If pobjRadio(intIndex).pblnCarriageReturn Then
                    strOut.AppendLine(vstrTab & "<br/>")
                End If
                ' The ampersand is escaped before the quote so that the &quot; produced is not
                ' escaped again: a"b&c becomes a&quot;b&amp;c in the value attribute. The label
                ' uses the mobile encoding helper instead.
                strOut.AppendLine(vstrTab & String.Format("<span style=""white-space:nowrap"" ><input type=""radio"" name=""{0}"" id=""{1}"" value=""{2}"" runat=""server""/>", strName, strRadioID, strValue.Replace("&", "&amp;").Replace("""", "&quot;")))
                strOut.AppendLine(vstrTab & String.Format("<label for=""{0}"">{1}&nbsp;</label></span>", strRadioID, clsMethodMobile.mGetHTMLEncodeScript(strValue)))
            Next

            Return strOut.ToString
        End Get
    End Property

#Region "プロパティ"

    ''' <summary>
    ''' ラジオボタン個数
    ''' </summary>
    Public Property pintRadioKeyIDCount() As Integer
        Get
            Return _pintRadioKeyIDCount
        End Get
        Set(ByVal Value As Integer)
            _pintRadioKeyIDCount = Value
        End Set
    End Property


    ''' <summary>
    ''' デフォルト値
    ''' </summary>
    Public Property pshtInitial() As Short
        Get
            Return _pshtInitial
        End Get
        Set(ByVal Value As Short)
            _pshtInitial = Value
        End Set
    End Property

    ''' <summary>
    ''' ラジオボタン設定
    ''' </summary>
    Public Property pobjRadio() As clsCtrlRadio()
        Get
            Return _pobjRadio
        End Get
        Set(ByVal Value As clsCtrlRadio())
            _pobjRadio = Value
        End Set
    End Property

#End Region


    ''' <summary>
    ''' Returns an empty string, so the group adds no registration-info markup.
    ''' </summary>
    Public Overrides ReadOnly Property GETRegistInfoHTML(ByVal vstrTab As String, ByVal vobjForm As clsForm) As String
        Get
            Dim strOut As New System.Text.StringBuilder

            Return strOut.ToString
        End Get
    End Property


End Class
End Namespace
