' Supplies either today's date or an empty string as the default, chosen by pblnToday, which the
' parameterized constructor sets.
#Region " デフォルト：日付"
<Serializable()> _
Public Class clsAdvDefaultDate
    Inherits clsAdvDefaultBase

    Public Sub New()
    End Sub

    Public Sub New(ByVal vblnToday As Boolean)
        Me._pblnToday = vblnToday
    End Sub

#Region "メンバ"
    Private _pblnToday As Boolean = False
    Public Property pblnToday() As Boolean
        Get
            Return _pblnToday
        End Get
        Set(value As Boolean)
            _pblnToday = value
        End Set
    End Property
#End Region

    Public Overrides Sub mInitDefaultValue(ByVal vintJobNumber As Integer)
        If Me.pblnToday = True Then
            ' The "/" in the pattern is the current culture's date separator, so the output
            ' follows the server culture.
            Me.pstrDefaultValue = Now.Date.ToString("yyyy/MM/dd")
        Else
            Me.pstrDefaultValue = ""
        End If
    End Sub
End Class
#End Region
