' Supplies a configured constant as the default, set through the constructor or the pstrFixedValue
' property.
#Region " デフォルト：固定値"
<Serializable()> _
Public Class clsAdvDefaultFixedValue
    Inherits clsAdvDefaultBase

    Public Sub New()
    End Sub

    Public Sub New(ByVal vstrFixedValue As String)
        Me._pstrFixedValue = vstrFixedValue
    End Sub

    Private _pstrFixedValue As String
    Public Property pstrFixedValue() As String
        Get
            Return _pstrFixedValue
        End Get
        Set(value As String)
            _pstrFixedValue = value
        End Set
    End Property

    Public Overrides Sub mInitDefaultValue(ByVal vintJobNumber As Integer)
        ' Copied on every call, so a Nothing fixed value yields a Nothing default.
        Me.pstrDefaultValue = Me.pstrFixedValue
    End Sub
End Class
#End Region
