' Plain format with no checks of its own; the parameterless constructor defaults to an empty fixed
' value, and the other takes the supplied default.
Option Strict On


<Serializable()> _
Public Class clsAdvFormatNormal
    Inherits clsAdvFormatBase

    Public Sub New()
        MyBase.New()

        pobjDefaultValue = New clsAdvDefaultFixedValue("")
    End Sub

    Public Sub New(ByVal vobjDefaultValue As clsAdvDefaultBase)
        MyBase.New()

        pobjDefaultValue = vobjDefaultValue

    End Sub

End Class
