Imports System.Windows.Forms
Imports AdvFormEditor.View.Control
Imports AdvFormEditor.Entity.Item

Namespace View.Item

    ''' <summary>
    ''' ダミーのItemCtrl
    ''' </summary>
    <Serializable()> _
    Public Class clsAdvItemCtrlDummy
        Inherits clsAdvItemCtrlBase

    End Class

End Namespace
