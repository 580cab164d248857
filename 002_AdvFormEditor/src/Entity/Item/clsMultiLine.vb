' Builds the HTML for a row item that places several input controls on one line. A label cell
' comes from the control in slot 1 of pobjControl, and each control from slot 2 onward then
' appends its own markup. Slot 0 is never read. The print and PDF variants return empty text.
Option Explicit On

Imports System.Text

Namespace Entity.Item

    ''' <summary>
    ''' 行内部に配置する複数のテキストボックスをまとめる項目クラス
    ''' </summary>
    <Serializable()> _
    <Xml.Serialization.XmlRoot("clsMultiLine")> _
    <ComponentModel.TypeConverter(GetType(Logic.FormControl.PropertyDisplayConverter))> _
    Public Class clsMultiLine

        Inherits clsItemBase

#Region " HTML作成関連 "

        Public ReadOnly Property GetHTMLLayoutItem( _
                    ByVal vstrTab As String, _
                    ByVal vblnPreview As Boolean) As String

            Get
                Dim sbHTML As New StringBuilder
                Dim strAstarisk As String = String.Empty
                Dim intChIndex As Integer

                ' A pshtMust value of exactly 1 marks the item as required; any other value leaves
                ' the asterisk text empty.
                If pshtMust = 1 Then
                    strAstarisk = String.Format("<span class=""{0}"">*</span>", "lbl_req")
                End If

                ' The label is taken only from control 1. Each "|" in its title becomes a line
                ' break, so a title "A|B" renders on two lines. The span's id is that control's
                ' pstrID.
                sbHTML.AppendLine(vstrTab & String.Format("<div class=""{0}"" ><span id=""{1}"" runat=""server"">{2}</span>{3}：</div>", _
                                                      "label_input", _
                                                      pobjControl(1).pobjCtrl.pstrID, _
                                                      pobjControl(1).pobjCtrl.pstrTitle.Replace("|", "<br/>"), _
                                                      strAstarisk))

                ' Controls are appended only when at least one slot exists after the label slot;
                ' with only slot 1, the result is just the label div.
                If UBound(pobjControl) > 1 Then
                    For intChIndex = 2 To UBound(pobjControl)

                        '複数行コメントの場合
                        If pobjControl(intChIndex).pshtType = basAdvEditCommon.enumControlType.ReferenceControl Then
                            ' If any control from slot 2 on is a ReferenceControl, the whole item
                            ' yields an empty string, and the label already appended is discarded.
                            Return String.Empty
                        End If

                        ' Each control renders itself in the multi-line block mode, with the
                        ' indent passed through unchanged.
                        sbHTML.Append(pobjControl(intChIndex).GetHTMLLayoutControl(vstrTab, _
                                                                          vblnPreview, _
                                                                          clsDefinition.enumBlockType.MultiLineBlock, _
                                                                          Nothing))

                    Next intChIndex
                End If

                Return sbHTML.ToString

            End Get

        End Property

        Public ReadOnly Property GetHTMLPrintLayoutItem( _
                    ByVal vstrTab As String, _
                    ByVal vblnPreview As Boolean, _
                    ByVal vintTitleWidth As Integer, _
                    ByVal vintColspan As Nullable(Of Integer)) As String

            Get
                ' No markup is produced, so this item adds nothing to print layouts.
                Dim sbHTML As New StringBuilder

                Return sbHTML.ToString

            End Get

        End Property

        Public ReadOnly Property GetHTMLPdfLayoutItem( _
                    ByVal vstrTab As String, _
                    ByVal vblnPreview As Boolean, _
                    ByVal vintColspan As Nullable(Of Integer)) As String

            Get
                ' No markup is produced, so this item adds nothing to PDF layouts.
                Dim sbHTML As New StringBuilder

                Return sbHTML.ToString

            End Get

        End Property

#End Region

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Setup with the label name is left to the base class's mInit. The parameterless
        ''' constructor above does no setup.
        ''' </summary>
        Public Sub New(ByVal vstrLabelName As String)
            MyBase.mInit(vstrLabelName)
        End Sub

    End Class


End Namespace
