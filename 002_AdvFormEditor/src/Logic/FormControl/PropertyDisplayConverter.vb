' A property attribute stores a display name, and a TypeConverter gives PropertyGrid a rebuilt,
' sorted property list in which each descriptor is wrapped in PropertyDisplayPropertyDescriptor.
Imports System.ComponentModel

Namespace Logic.FormControl
''' <summary>
''' PropertyGridのPropertyのDisplayNameをコントロールするためのクラス
''' </summary>
<AttributeUsage(AttributeTargets.Property)>
Friend Class PropertyDisplayNameAttribute
    Inherits Attribute
    Private myPropertyDisplayName As String

    Public Sub New(name As String)
        Me.myPropertyDisplayName = name
    End Sub

    Public ReadOnly Property PropertyDisplayName() As String
        Get
            Return Me.myPropertyDisplayName
        End Get
    End Property
End Class

''' <summary>
''' PropertyGridのPropertyのDisplayNameをコントロールするためのクラス
''' </summary>
Public Class PropertyDisplayConverter
    Inherits TypeConverter
    Public Overrides Function GetProperties(context As ITypeDescriptorContext, instance As Object, filters As Attribute()) As PropertyDescriptorCollection
        ' Passing True ignores any ICustomTypeDescriptor on the instance, so the instance's plain
        ' properties are used.
        Dim orgProps As PropertyDescriptorCollection =
            TypeDescriptor.GetProperties(instance, filters, True)
        Dim newProps As New PropertyDescriptorCollection(Nothing)
        For Each prop As PropertyDescriptor In orgProps
            newProps.Add(New PropertyDisplayPropertyDescriptor(prop))
        Next
        'ソートを行う。
        newProps = newProps.Sort()
        ' Sort returns a new sorted collection rather than reordering in place, which is why its
        ' result is reassigned.
        Return newProps
    End Function

    ''' <summary>
    ''' Returning True makes PropertyGrid call GetProperties above to list the object's properties.
    ''' </summary>
    Public Overrides Function GetPropertiesSupported(context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
End Class

End Namespace
