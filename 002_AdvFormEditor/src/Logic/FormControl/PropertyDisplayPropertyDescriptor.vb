Imports System.ComponentModel

Namespace Logic.FormControl
''' <summary>
''' PropertyGridに表示する名前をPropertyDisplayName属性から取るプロパティ記述子。
''' 値の読み書きは元の記述子に任せる。
''' </summary>
Public Class PropertyDisplayPropertyDescriptor
    Inherits PropertyDescriptor
    ''' <summary>
    ''' The wrapped descriptor. Every value operation and type query below is passed straight to it,
    ''' so DisplayName is the only thing that differs.
    ''' </summary>
    Private ReadOnly _pobjProperty As PropertyDescriptor

    Public Sub New(ByVal vobjProperty As PropertyDescriptor)
        ' MyBase.New copies the wrapped descriptor's name and attributes, so members not
        ' overridden here, such as Category, still match it.
        MyBase.New(vobjProperty)
        _pobjProperty = vobjProperty
    End Sub

    ''' <summary>PropertyDisplayName属性があればその名前、なければ元の表示名</summary>
    Public Overrides ReadOnly Property DisplayName() As String
        Get
            ' If the lookup yields Nothing, the wrapped descriptor's own display name is used. For
            ' example, pstrKeyName with PropertyDisplayName("条件キー名") shows "条件キー名" instead.
            Dim objAttribute As PropertyDisplayNameAttribute = CType(_pobjProperty.Attributes(GetType(PropertyDisplayNameAttribute)), PropertyDisplayNameAttribute)
            If objAttribute Is Nothing Then Return _pobjProperty.DisplayName
            Return objAttribute.PropertyDisplayName
        End Get
    End Property

    Public Overrides ReadOnly Property ComponentType() As Type
        Get
            Return _pobjProperty.ComponentType
        End Get
    End Property

    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return _pobjProperty.IsReadOnly
        End Get
    End Property

    Public Overrides ReadOnly Property PropertyType() As Type
        Get
            Return _pobjProperty.PropertyType
        End Get
    End Property

    Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        Return _pobjProperty.CanResetValue(component)
    End Function

    Public Overrides Function GetValue(ByVal component As Object) As Object
        Return _pobjProperty.GetValue(component)
    End Function

    Public Overrides Sub ResetValue(ByVal component As Object)
        _pobjProperty.ResetValue(component)
    End Sub

    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        _pobjProperty.SetValue(component, value)
    End Sub

    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        Return _pobjProperty.ShouldSerializeValue(component)
    End Function
End Class
End Namespace
