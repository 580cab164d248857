' Defines the items that make up block lines (detail columns, multi-line rows and empty rows) and
' the registration page HTML built from them. Each item keeps its controls in pobjControl by
' position: slot 0 a dummy control, slot 1 the label whose title serves as the item title, and
' slots from 2 the input controls. GetRegistInfoHTML walks slots 2 onward, writing a summary row
' and a hidden detail table for each control and advancing a caller-owned counter so table IDs
' stay distinct across items. clsColumn also treats slot 2 as an optional calculation control.
Imports clsDefinition
#Region " AdvFormEditor.Entity.Item namespace "
Namespace Entity.Item
#Region " base item classes "

    ''' <summary>
    ''' アイテムクラス(列、行、ダミー行)の基本クラス
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public MustInherit Class clsItemBase

        ''' <summary>
        ''' アイテムタイプ
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property penumType() As enumLineType
            Get
                'オブジェクト名
                Dim strItemName As String = Me.GetType.Name

                ' The runtime class name decides the type; a subclass other than these three
                ' matches no case and the property returns the enum's default value.
                Select Case strItemName
                    Case GetType(clsMultiLine).Name
                        Return enumLineType.MultiLine
                    Case GetType(clsColumn).Name
                        Return enumLineType.DetailColumn
                    Case GetType(clsItemDummy).Name
                        Return enumLineType.DummyLine
                End Select
            End Get
        End Property

        Private _pstrID As String
        ''' <summary>
        ''' Not serialized because the title lives in the label control at slot 1 and is read from
        ''' and written to it.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> _
       Public Property pstrTitle() As String
            Get
                ' A missing array or an empty slot 1 reads as ""; the setter has no such checks
                ' and needs slot 1 filled.
                If pobjControl Is Nothing Then Return ""
                If pobjControl(1) IsNot Nothing Then
                    Return pobjControl(1).pobjCtrl.pstrTitle
                End If

                Return ""
            End Get
            Set(ByVal Value As String)
                pobjControl(1).pobjCtrl.pstrTitle = Value
            End Set
        End Property

        Public Property pstrID() As String
            Get
                Return _pstrID
            End Get
            Set(ByVal Value As String)
                _pstrID = Value
            End Set
        End Property

        ''' <summary>
        ''' Position-based: index 0 dummy, 1 label, 2 onward input controls, the layout
        ''' GetRegistInfoHTML and clsColumn.pobjCalcCtrl depend on.
        ''' </summary>
        Private _pobjControl As Control.clsControl()
        Public Property pobjControl() As Control.clsControl()
            Get
                Return _pobjControl
            End Get
            Set(ByVal value() As Control.clsControl)
                _pobjControl = value
            End Set
        End Property

        Private _pstrRight As String
        Public Property pstrRight() As String
            Get
                Return _pstrRight
            End Get
            Set(ByVal value As String)
                _pstrRight = value
            End Set
        End Property

        ''' <summary>
        ''' GetRegistInfoHTML prints "必須" when this is 1 and "任意" for any other value.
        ''' </summary>
        Private _pshtMust As Short
        ''' <summary>
        ''' 必須項目?
        ''' </summary>
        ''' <remarks></remarks>
        Public Property pshtMust() As Short
            Get
                Return _pshtMust
            End Get
            Set(ByVal value As Short)
                _pshtMust = value
            End Set
        End Property

        ''' <summary>
        ''' Deep copy made by serializing this item with clsSerializer and deserializing the stream
        ''' as T, so the controls in the copy are new objects rather than shared ones.
        ''' </summary>
        Public Function Clone(Of T)() As T
            Dim objSerializer As New Logic.FormCommon.clsSerializer
            Dim objMStream = Logic.FormCommon.clsSerializer.SerializeObject(Me)
            Return Logic.FormCommon.clsSerializer.DeSerializeObject(Of T)(objMStream)
        End Function
        ''' <summary>
        ''' Leaves pobjControl Nothing, so pstrTitle reads "" until mInit or a setter supplies
        ''' controls.
        ''' </summary>
        Sub New()

        End Sub
        Sub New(ByVal vstrLabelName As String)
            mInit(vstrLabelName)
        End Sub
        Public Sub mInit(ByVal vstrLabelName As String)
            ' ReDim Preserve sizes the array to exactly two slots, dropping any from index 2
            ' onward, and both slots are then replaced with a new dummy and a label named
            ' vstrLabelName.
            ReDim Preserve _pobjControl(1)
            _pobjControl(0) = New Control.clsControl(enumControlType.DummyControl, "")
            _pobjControl(1) = New Control.clsControl(enumControlType.LabelControl, vstrLabelName)
            _pstrRight = ""

        End Sub

        Public Shared Function GetParentItem(ByVal vaobjSearchBlock() As Block.clsBlockCtrl _
                                          , ByVal vobjTargetControl As Control.clsControl) As clsItemBase
            ' Finds the owning line first, then returns the first multi-line or detail-column item
            ' whose control array holds vobjTargetControl by reference; Nothing and dummy-line
            ' items are skipped, and Nothing is returned when no item matches.
            Dim objLine = Line.clsLineCtrlBase.GetParentLine(vaobjSearchBlock, vobjTargetControl)

            For Each objItem In objLine.pobjItem
                If objItem IsNot Nothing Then
                    Select Case objItem.penumType
                        Case enumLineType.MultiLine, enumLineType.DetailColumn
                            Dim objResult = From objCtrl As Control.clsControl In CType(objItem, clsItemBase).pobjControl _
                                                 Where objCtrl Is vobjTargetControl

                            If objResult.Any Then Return objItem
                    End Select

                End If
            Next

            Return Nothing
        End Function
        Private _penumColumnTypeName As ColumnType
        ''' <summary>
        ''' 項目属性
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlIgnore()> _
        Public Property penumColumnTypeName() As ColumnType
            Get
                Return _penumColumnTypeName
            End Get
            Set(ByVal value As ColumnType)
                _penumColumnTypeName = value
            End Set
        End Property
        Private _pintColumnSize As Integer?
        ''' <summary>
        ''' 項目ｻｲｽﾞ
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlIgnore()> _
        Public Property pstrColumnSize() As String
            Get
                If _pintColumnSize IsNot Nothing Then
                    Return _pintColumnSize.ToString
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                ' Null or "" clears the size; other text goes through Integer.Parse, so "20"
                ' stores 20 while "abc" or a number beyond Integer range throws and keeps the
                ' previous size.
                If String.IsNullOrEmpty(value) Then
                    _pintColumnSize = Nothing
                Else

                    _pintColumnSize = Integer.Parse(value)
                End If
            End Set
        End Property
        ''' <summary>
        ''' Writes two rows per input control in slots 2 to the last: an eleven-cell summary row
        ''' (toggle button, index, item title, control title, pstrRW, required flag, control ID,
        ''' type name, DB column, column type, size) and a row spanning all eleven with the hidden
        ''' detail table; with only two slots it returns "".
        ''' </summary>
        Public Function GetRegistInfoHTML(ByVal vstrTab As String, ByVal vintIndex As Integer, ByRef rintIDCount As Integer, ByVal vobjForm As Base.clsForm) As String
            Dim strHTML As New System.Text.StringBuilder
            Dim strControlID As String = "FormNormal"

            For i = 2 To UBound(pobjControl)
                strHTML.AppendLine(vstrTab & "<tr>")
                strHTML.AppendLine(vstrTab & vbTab & "<td nowrap>")
                ' Each "%" becomes the current counter, so with rintIDCount 5 the button toggles
                ' the display of tbl5, the ID the detail table for this same control receives
                ' below.
                strHTML.AppendLine(vstrTab & vbTab & vbTab & "<input type=""button"" value=""詳細"" onclick=""if(tbl%.style.display == 'none') {tbl%.style.display = '';}else{tbl%.style.display = 'none';}"" />".Replace("%", rintIDCount.ToString))
                strHTML.AppendLine(vstrTab & vbTab & "</td>")
                strHTML.AppendLine(vstrTab & vbTab & "<td nowrap>")
                ' Index and item title appear only on the first control's row; later rows of the
                ' same item show &nbsp; in those cells.
                If i = 2 Then
                    strHTML.AppendLine(vstrTab & vbTab & vbTab & vintIndex.ToString)
                Else
                    strHTML.AppendLine(vstrTab & vbTab & vbTab & "&nbsp;")
                End If
                strHTML.AppendLine(vstrTab & vbTab & "</td>")

                strHTML.AppendLine(vstrTab & vbTab & "<td width=""40%"">")
                If i = 2 AndAlso pobjControl(1).pobjCtrl.pstrTitle IsNot Nothing AndAlso pobjControl(1).pobjCtrl.pstrTitle.Length > 0 Then
                    strHTML.AppendLine(vstrTab & vbTab & vbTab & pobjControl(1).pobjCtrl.pstrTitle)
                Else
                    strHTML.AppendLine(vstrTab & vbTab & vbTab & "&nbsp;")
                End If

                strHTML.AppendLine(vstrTab & vbTab & "</td>")
                strHTML.AppendLine(vstrTab & vbTab & "<td width=""30%"">")
                ' For a DetailSum control, the cell lists each detail block whose pobjDetailTally
                ' key matches this control's key, followed by "合計"; element 0 of the key lookup is
                ' read, so the form must contain a control with that key.
                If pobjControl(i).pshtType = enumControlType.DetailSum Then
                    Dim objResult2 = From objControl As Control.clsControl In vobjForm.GetControls(False) Where objControl.pstrCtrlKeyID = pobjControl(i).pstrCtrlKeyID
                    Dim objResult3 = From objBlockCtrl As Block.clsBlockCtrl In vobjForm.pobjBlock Where objBlockCtrl.penumBlockType = enumBlockType.DetailBlock
                    Dim objBlock As Block.clsBlockDetail

                    For Each objlock1 As Block.clsBlockCtrl In objResult3.ToArray

                        objBlock = DirectCast(objlock1.pobjBlock, Block.clsBlockDetail)
                        ' Detail blocks without a tally can't match and are passed over.
                        If objBlock.pobjDetailTally Is Nothing Then
                            Continue For
                        End If

                        If objBlock.pobjDetailTally.pstrCtrlKeyID = objResult2.ToArray(0).pstrCtrlKeyID Then
                            strHTML.AppendLine(vstrTab & vbTab & vbTab & objlock1.pstrGetName & "合計")
                        End If

                    Next
                ElseIf pobjControl(i).pobjCtrl.pstrTitle IsNot Nothing AndAlso pobjControl(i).pobjCtrl.pstrTitle.Length > 0 Then
                    strHTML.AppendLine(vstrTab & vbTab & vbTab & pobjControl(i).pobjCtrl.pstrTitle)
                Else
                    strHTML.AppendLine(vstrTab & vbTab & vbTab & "&nbsp;")
                End If

                strHTML.AppendLine(vstrTab & vbTab & "</td>")
                strHTML.AppendLine(vstrTab & vbTab & "<td width=""20%"">")
                ' Taken from the label in slot 1, so every row of the item repeats the same value.
                If pobjControl(1).pobjCtrl.pstrRW IsNot Nothing AndAlso pobjControl(1).pobjCtrl.pstrRW.Length > 0 Then
                    strHTML.AppendLine(vstrTab & vbTab & vbTab & pobjControl(1).pobjCtrl.pstrRW)
                Else
                    strHTML.AppendLine(vstrTab & vbTab & vbTab & "&nbsp;")
                End If
                strHTML.AppendLine(vstrTab & vbTab & "</td>")
                strHTML.AppendLine(vstrTab & vbTab & "<td nowrap>")
                strHTML.AppendLine(vstrTab & vbTab & vbTab & IIf(pshtMust = 1, "必須", "任意"))
                strHTML.AppendLine(vstrTab & vbTab & "</td>")

                strHTML.AppendLine(vstrTab & vbTab & "<td nowrap>")
                strHTML.AppendLine(vstrTab & vbTab & vbTab & pobjControl(i).pobjCtrl.pstrID)
                strHTML.AppendLine(vstrTab & vbTab & "</td>")
                strHTML.AppendLine(vstrTab & vbTab & "<td nowrap>")
                strHTML.AppendLine(vstrTab & vbTab & vbTab & pobjControl(i).mGetHTMLControlTypeName)
                strHTML.AppendLine(vstrTab & vbTab & "</td>")

                ' Reference controls replace the DB column, column type and size cells with one
                ' three-column link to the #tblReference anchor, keeping the row at eleven
                ' columns.
                If pobjControl(i).pshtType = enumControlType.ReferenceControl Then
                    strHTML.AppendLine(vstrTab & vbTab & "<td nowrap colspan='3'><a href=""#tblReference"">▼</a></td nowrap>")
                Else
                    strHTML.AppendLine(vstrTab & vbTab & "<td nowrap>")
                    strHTML.AppendLine(vstrTab & vbTab & vbTab & pobjControl(i).pstrDBColumnName)
                    If Not String.IsNullOrEmpty(pobjControl(i).pstrDBSubColumnName) Then
                        strHTML.AppendLine(vstrTab & vbTab & vbTab & "<br/>")
                        strHTML.AppendLine(vstrTab & vbTab & vbTab & pobjControl(i).pstrDBSubColumnName)
                    End If
                    strHTML.AppendLine(vstrTab & vbTab & "</td>")
                    strHTML.AppendLine(vstrTab & vbTab & "<td width=""10%"" nowrap>")
                    strHTML.AppendLine(vstrTab & vbTab & vbTab & pobjControl(i).pstrColumnTypeName)
                    strHTML.AppendLine(vstrTab & vbTab & "</td>")

                    strHTML.AppendLine(vstrTab & vbTab & "<td nowrap>")
                    If Not String.IsNullOrEmpty(pobjControl(i).pstrColumnSize) Then
                        strHTML.AppendLine(vstrTab & vbTab & vbTab & pobjControl(i).pstrColumnSize)
                    Else
                        strHTML.AppendLine(vstrTab & vbTab & vbTab & "&nbsp;")
                    End If
                    strHTML.AppendLine(vstrTab & vbTab & "</td>")
                End If


                strHTML.AppendLine(vstrTab & "</tr>")
                strHTML.AppendLine(vstrTab & "<tr>")
                strHTML.AppendLine(vstrTab & vbTab & "<td width=""100%"" colspan=""11"">")
                strHTML.AppendLine(vstrTab & vbTab & vbTab & String.Format("<table id=""tbl{0}"" width=""100%""" & " class=""{1}"" border=""1"" cellspacing=""1"" cellpadding=""1"" style=""display:none"">", rintIDCount.ToString, strControlID))
                ' The control's own registration rows are nested in the detail table with three
                ' further tab levels of indentation.
                strHTML.AppendLine(pobjControl(i).pobjCtrl.GETRegistInfoHTML(vstrTab & vbTab & vbTab & vbTab, vobjForm))
                strHTML.AppendLine(vstrTab & vbTab & vbTab & "</table>")
                strHTML.AppendLine(vstrTab & vbTab & vbTab & "</td>")
                strHTML.AppendLine(vstrTab & "</tr>")
                ' Advances once per control; being ByRef, an item with two input controls starting
                ' at 5 uses tbl5 and tbl6 and hands 7 back to the caller for the next item.
                rintIDCount += 1
            Next
            Return strHTML.ToString
        End Function
    End Class
#End Region
#Region "base item classes"
    ''' <summary>
    ''' Detail column item; besides the base slots it may hold a calculation control in slot 2.
    ''' </summary>
    <Serializable()> _
    Public Class clsColumn : Inherits clsItemBase

        Private _pblnCalc As Boolean
        Public Property pblnCalc() As Boolean
            Get
                Return _pblnCalc
            End Get
            Set(ByVal Value As Boolean)
                _pblnCalc = Value
            End Set
        End Property

        Public Property pobjCalcCtrl() As Control.clsControl
            Get
                ' A calc control is recognized only when the array has exactly three slots and
                ' slot 2 is a DetailCalc control; any other shape reports Nothing.
                If UBound(pobjControl) = 2 Then
                    If pobjControl(2).pshtType = enumControlType.DetailCalc Then
                        Return pobjControl(2)
                    Else
                        Return Nothing
                    End If
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal Value As Control.clsControl)
                ' Setting Nothing shrinks the array back to the dummy and label slots only when
                ' slot 2 holds a DetailCalc control in a three-slot array; otherwise the array is
                ' left unchanged.
                If Value Is Nothing Then
                    If UBound(pobjControl) = 2 Then
                        If pobjControl(2).pshtType = enumControlType.DetailCalc Then
                            ReDim Preserve pobjControl(1)
                        End If
                    End If
                Else
                    ' A non-null value grows the array to three slots when shorter, then
                    ' overwrites slot 2, replacing whatever control was there.
                    If pobjControl.Length < 3 Then
                        ReDim Preserve pobjControl(2)
                    End If
                    pobjControl(2) = Value
                End If

            End Set
        End Property
        Sub New()
        End Sub
        Sub New(ByVal vstrLabelName As String)
            mInit(vstrLabelName)
        End Sub
    End Class
    ''' <summary>
    ''' 空行クラス
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class clsItemDummy : Inherits clsItemBase

        ''' <summary>
        ''' Creates two empty slots and fills only the one whose index is the value of
        ''' enumControlType.DummyControl; there is no label, and GetParentItem passes this item over
        ''' because its penumType is DummyLine.
        ''' </summary>
        Sub New()
            ReDim pobjControl(1)
            pobjControl(enumControlType.DummyControl) = New Control.clsControl(enumControlType.DummyControl, "")
        End Sub

    End Class

#End Region
End Namespace
#End Region
