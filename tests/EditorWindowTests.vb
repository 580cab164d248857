Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports AdvFormEditor
Imports AdvFormEditor.Entity.Block
Imports AdvFormEditor.Entity.Control
Imports Mobile = FENDADEX.EV.AF.Mobile.Form.Function

''' <summary>
''' The editor's main window and the classes it drives. Each test opens the window, whose Load sets
''' the editor's globals and a new form; the globals make these tests one sequence.
''' </summary>
Public Class EditorWindowTests

    ''' <summary>A new form with one multi-line block (three lines) and a text box in line 1.</summary>
    Private Shared Function mFormWithTextBox() As frmAdvEditMain
        ' Showing the window runs its Load, which resets the editor globals and creates a new
        ' form. Controller calls must come after Show.
        Dim frmMain As New frmAdvEditMain
        frmMain.Show()
        pobjFormController.AddBlock(clsDefinition.enumBlockType.MultiLineBlock)
        ' Control index 0 selects the item itself, which is the target AddMultiLineCtrl adds to.
        mSelect(1, 1, 0)
        pobjFormController.AddMultiLineCtrl(enumControlType.TextBoxControl)
        Return frmMain
    End Function

    ''' <summary>
    ''' Always targets block 1 as a multi-line block. A control index above 0 marks the selection as
    ''' a text box; 0 leaves the control type 0.
    ''' </summary>
    Private Shared Sub mSelect(ByVal vshtLine As Short, ByVal vshtItem As Short, ByVal vshtCtrl As Short)
        pobjAdvSelect.pblnSelect = True
        pobjAdvSelect.pshtSelctBlock = 1
        pobjAdvSelect.pshtSelctBlockType = clsDefinition.enumBlockType.MultiLineBlock
        pobjAdvSelect.pshtSelectLine = vshtLine
        pobjAdvSelect.pshtSelectLineItem = vshtItem
        pobjAdvSelect.pshtSelectCtrl = vshtCtrl
        pobjAdvSelect.pshtSelectCtrlType = If(vshtCtrl > 0, enumControlType.TextBoxControl, 0)
    End Sub

    Private Shared Function mLine(ByVal vshtLine As Short) As Entity.Item.clsItemBase
        ' Returns item 1 of the given line in block 1, using the same 1-based line and item
        ' numbers as the selection.
        Return pobjAdvForm.pobjBlock(1).pobjBlock.pobjLine(vshtLine).pobjItem(1)
    End Function

    Private Shared Sub mReLayout(ByVal vobjGraphics As Graphics)
        ' A new layout is attached to the form and rebuilt against the given Graphics. The tests
        ' pass one from an off-screen bitmap so no visible surface is needed.
        pobjAdvBlockLayout = New clsAdvBlockLayout
        pobjAdvForm.pobjBlockLayout = pobjAdvBlockLayout
        pobjAdvBlockLayout.mReCreateLayoutBlock(vobjGraphics)
    End Sub

    <Fact>
    Public Sub NewFormGetsBlockLineAndTextBox()
        Using frmMain = mFormWithTextBox()
            pobjFormController.AddLine(clsDefinition.enumLineType.MultiLine)
            ' The three lines of a new block plus the one just added give an upper bound of 4.
            Assert.Equal(4, UBound(pobjAdvForm.pobjBlock(1).pobjBlock.pobjLine))
            ' slot 1 of an item is its title label; the text box follows it
            Assert.Equal(enumControlType.TextBoxControl, CType(mLine(1).pobjControl(2).pshtType, enumControlType))
            Assert.IsType(Of clsCtrlTextBox)(mLine(1).pobjControl(2).pobjCtrl)
        End Using
    End Sub

    <Fact>
    Public Sub UndoTakesTheLastStepBackAndRedoRepeatsIt()
        Using frmMain = mFormWithTextBox()
            ' The snapshot is taken before the change. Undo then returns to one block, and redo
            ' restores the label block as block 2.
            pobjAdvUndo.mSetUndo()
            pobjFormController.AddBlock(clsDefinition.enumBlockType.LabelBlock)
            Assert.Equal(2, UBound(pobjAdvForm.pobjBlock))
            Assert.True(pobjAdvUndo.mUndo())
            Assert.Equal(1, UBound(pobjAdvForm.pobjBlock))
            Assert.True(pobjAdvUndo.mRedo())
            Assert.Equal(clsDefinition.enumBlockType.LabelBlock, pobjAdvForm.pobjBlock(2).penumBlockType)
        End Using
    End Sub

    <Fact>
    Public Sub CopyAndPasteOfAControlGivesANewID()
        Using frmMain = mFormWithTextBox(), objBitmap As New Bitmap(800, 400), objGraphics = Graphics.FromImage(objBitmap)
            mReLayout(objGraphics)
            mSelect(1, 1, 1)
            pobjAdvClipboard.mSetClipboard()
            mSelect(2, 1, 0)
            Assert.True(pobjAdvClipboard.mCheckClipboard())
            ' Pasting takes the Graphics because the layout is rebuilt against it.
            Assert.True(pobjAdvClipboard.mPasteClipboard(objGraphics))
            Assert.Equal(enumControlType.TextBoxControl, CType(mLine(2).pobjControl(2).pshtType, enumControlType))
            ' The pasted text box must receive a key ID different from its source.
            Assert.NotEqual(mLine(1).pobjControl(2).pstrCtrlKeyID, mLine(2).pobjControl(2).pstrCtrlKeyID)
        End Using
    End Sub

    <Fact>
    Public Sub LayoutPaintsTheFormAndPointFindsTheBlock()
        Using frmMain = mFormWithTextBox(), objBitmap As New Bitmap(800, 400), objGraphics = Graphics.FromImage(objBitmap)
            mReLayout(objGraphics)
            ' The grid, the block and the selection all paint through one set of event arguments
            ' on the bitmap.
            Dim objArgs As New PaintEventArgs(objGraphics, New Rectangle(0, 0, 800, 400))
            pobjAdvEditWork.pViewGrid(objArgs)
            pobjAdvBlockLayout.pobjBlock(1).pobjBlock.pPaint(objArgs)
            mSelect(1, 1, 1)
            pobjAdvSelect.pSetNowRect()
            pobjAdvSelect.pPaint(objArgs)

            With pobjAdvBlockLayout.pobjBlock(1).pobjBlock
                ' A point 3 pixels inside the block's bottom-right corner hits a block and returns
                ' above 0. One 3 pixels outside it returns 0.
                Assert.True(pobjAdvBlockLayout.pChkPoint(.pshtX + .pshtWidth - 3, .pshtY + .pshtHeight - 3) > 0)
                Assert.Equal(0, pobjAdvBlockLayout.pChkPoint(.pshtX + .pshtWidth + 3, .pshtY + .pshtHeight + 3))
            End With

            ' moving a detail block's column moves its control with it
            pobjFormController.AddBlock(clsDefinition.enumBlockType.DetailBlock)
            pobjAdvSelect.pshtSelctBlock = 2
            pobjAdvSelect.pshtSelectLine = 1
            pobjFormController.AddDetailCtrl(enumControlType.TextBoxControl)
            pobjAdvSelect.pshtSelectLine = 2
            pobjFormController.AddDetailCtrl(enumControlType.DateControl)
            ' The layout must be rebuilt so that layout block 2 exists for the detail block just
            ' added.
            mReLayout(objGraphics)
            With DirectCast(pobjAdvBlockLayout.pobjBlock(2).pobjBlock, AdvFormEditor.View.Block.clsAdvDetailBlockLine)
                ' After column 1 moves to position 2, the date control sits in column 1 and the
                ' text box in column 2.
                Assert.True(.MoveLine(1, 2))
                Assert.IsType(Of AdvFormEditor.View.Control.clsAdvDetailDateTextCtrl)(.pobjCtrl(1).pobjCtrl(1).pobjCtrl(1).pobjCtrl)
                Assert.IsType(Of AdvFormEditor.View.Control.clsAdvDetailTextCtrl)(.pobjCtrl(2).pobjCtrl(1).pobjCtrl(1).pobjCtrl)
            End With
        End Using
    End Sub

    <Fact>
    Public Sub TextBoxInitialValueIsWrittenBack()
        Using frmMain = mFormWithTextBox()
            mSelect(1, 1, 1)
            ' The menu item opens a modal dialog, so PerformClick does not return until that
            ' dialog closes. The timer ticks on the dialog's message loop, polling every 200 ms.
            ' It stops once the dialog is found, so it fills and saves the dialog only once.
            Dim tmrDialog As New Timer With {.Interval = 200}
            AddHandler tmrDialog.Tick, Sub()
                                           Dim frmInitial = Application.OpenForms.OfType(Of frmPE_TextBoxInitialValue).FirstOrDefault()
                                           If frmInitial Is Nothing Then Exit Sub
                                           tmrDialog.Stop()
                                           DirectCast(frmInitial.Controls.Find("rdoApplyInfo", True)(0), RadioButton).Checked = True
                                           DirectCast(frmInitial.Controls.Find("cmbApplyType", True)(0), ComboBox).SelectedItem = "申請者名"
                                           DirectCast(frmInitial.Controls.Find("btnSave", True)(0), Button).PerformClick()
                                       End Sub
            tmrDialog.Start()
            ' This returns only after the timer handler has clicked save and the dialog has
            ' closed.
            DirectCast(frmMain.MainMenuStrip.Items("mnuCtrl"), ToolStripMenuItem).DropDownItems("mnuCtrlInitialValue").PerformClick()

            Dim objText = DirectCast(mLine(1).pobjControl(2).pobjCtrl, clsCtrlTextBox)
            ' Choosing 申請者名 must store both the UserName initial type and the displayed text.
            Assert.Equal(FENDADEX.EV.AF.Form.Master.clsWFSystemDataAccess.enumApplyInitialType.UserName, objText.pobjApplyInitialValue.penumApplyInitialType)
            Assert.Equal("申請者名", objText.pstrInitial)
        End Using
    End Sub

    <Fact>
    Public Sub MasterReferSaveKeepsTheGridEdits()
        Using frmMaster As New frmPE_MasterReferDetail
            frmMaster.Show()
            Dim dgvDisplay = DirectCast(frmMaster.Controls.Find("dgvDisplay", True)(0), DataGridView)
            Dim dgvSearch = DirectCast(frmMaster.Controls.Find("dgvSearch", True)(0), DataGridView)
            ' as after reading a table's columns: two, the first the key and the second the display value
            For Each strColumn In {"CODE", "NAME"}
                frmMaster.mInsertDataGridViewDisplay(dgvDisplay, strColumn)
                frmMaster.mInsertDataGridViewSearch(dgvSearch, strColumn, "System.String")
                DirectCast(frmMaster.Controls.Find("cmbKeyColumn", True)(0), ComboBox).Items.Add(strColumn)
                DirectCast(frmMaster.Controls.Find("cmbDspColumn", True)(0), ComboBox).Items.Add(strColumn)
            Next
            DirectCast(frmMaster.Controls.Find("cmbKeyColumn", True)(0), ComboBox).SelectedIndex = 0
            DirectCast(frmMaster.Controls.Find("cmbDspColumn", True)(0), ComboBox).SelectedIndex = 1
            dgvDisplay.Rows(1).Cells("Size").Value = "60%"
            dgvSearch.Rows(0).Cells("Visible").Value = frmPE_MasterReferDetail.ADV_EDIT_MASTERREFER_YES

            ' save: the column check fails without a database, and once its message is closed the dialog stays
            Dim tmrMessage As New Timer With {.Interval = 200}
            AddHandler tmrMessage.Tick, Sub()
                                            Dim frmMessage = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(p) p IsNot frmMaster AndAlso Not TypeOf p Is frmAdvEditMain)
                                            If frmMessage Is Nothing Then Exit Sub
                                            tmrMessage.Stop()
                                            frmMessage.Close()
                                        End Sub
            tmrMessage.Start()
            ' The save handler is private, so it is invoked by reflection with null sender and
            ' arguments.
            GetType(frmPE_MasterReferDetail).GetMethod("btnSave_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frmMaster, {Nothing, Nothing})
            ' pblnOK stays False, so the dialog was not accepted, yet the grid edits must remain.
            Assert.False(frmMaster.pblnOK)
            Assert.Equal("60%", dgvDisplay.Rows(1).Cells("Size").Value)
            Assert.Equal(frmPE_MasterReferDetail.ADV_EDIT_MASTERREFER_YES, dgvSearch.Rows(0).Cells("Visible").Value)

            ' a single key and display row keeps its width too
            DirectCast(frmMaster.Controls.Find("cmbDspColumn", True)(0), ComboBox).SelectedIndex = 0
            dgvDisplay.Rows(0).Cells("Size").Value = "80%"
            ' The timer stopped after closing the first message, so it is restarted for this
            ' second save.
            tmrMessage.Start()
            GetType(frmPE_MasterReferDetail).GetMethod("btnSave_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frmMaster, {Nothing, Nothing})
            Assert.Equal(frmPE_MasterReferDetail.ADV_EDIT_MASTERREFER_KEYDISPLAY, dgvDisplay.Rows(0).Cells("Type").Value)
            Assert.Equal("80%", dgvDisplay.Rows(0).Cells("Size").Value)
        End Using
    End Sub

    <Fact>
    Public Sub StageSetOnAnItemReachesTheGeneratedConfig()
        Using frmMain = mFormWithTextBox()
            ' the grid sets the item's stage, then raises PropertyValueChanged
            mLine(1).pstrRight = "S1"
            GetType(frmAdvEditMain).GetMethod("prgProperty_PropertyValueChanged", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frmMain, {Nothing, Nothing})
            ' IDs are assigned before generation, as in the markup test.
            pobjFormController.SetControlID()
            ' mGenerate returns a path prefix. The stage must appear on the first item of the
            ' first association in the generated config file.
            Dim objConfig = Mobile.clsMethod.mDeSerializeObjectXMLFile(Of Mobile.clsAdvFormDBAccess)(MobileGenerationTests.mGenerate(pobjAdvForm) & ".Form.config")
            Assert.Equal("S1", objConfig.paobjDBAssociation(0).paobjItem(0).pstrInputStage)
        End Using
    End Sub

End Class
