''' <summary>
''' 計算項目ベース
''' </summary>
<Serializable(), System.Xml.Serialization.XmlInclude(GetType(clsAdvCalcItemFixedValue)), _
System.Xml.Serialization.XmlInclude(GetType(clsAdvCalcItemControl))> _
Public Class clsAdvCalcItemBase
    ''' <summary>計算時の該当項目の行計算処理方式</summary>
    Private _penumCalcAccountType As clsDefinition.enumCalcAccountType

    ''' <summary>
    ''' XML deserialization creates instances through a public parameterless constructor. This one
    ''' sets the default of AddType, which the subclasses' constructors also inherit before they
    ''' assign their own values.
    ''' </summary>
    Public Sub New()
        Me._penumCalcAccountType = clsDefinition.enumCalcAccountType.AddType
    End Sub

    ''' <summary>計算初期処理方式を取得する。行計算で使用する計算方式に変換する</summary>
    ''' <value>行計算処理方式</value>
    ''' <returns>行計算処理方式</returns>
    Public Property penumCalcAccountType() As clsDefinition.enumCalcAccountType
        Get
            Return Me._penumCalcAccountType
        End Get
        Set(ByVal value As clsDefinition.enumCalcAccountType)
            Me._penumCalcAccountType = value
        End Set
    End Property

    ''' <summary>計算項目の種類を取得する</summary>
    ''' <value>計算項目の種類</value>
    ''' <returns>計算項目の種類</returns>
    ReadOnly Property penumGetItemType() As clsDefinition.enumCalcItemType
        Get
            ' The case is chosen by the runtime type's simple name. Any other type, including the
            ' base class itself, matches no case, so the property returns the enum's default
            ' value.
            Select Case Me.GetType().Name
                ' For example, a clsAdvCalcItemControl instance held in a clsAdvCalcItemBase
                ' variable still reports HTMLControl.
                Case GetType(clsAdvCalcItemControl).Name
                    '項目種別が「HTMLコントロール」の項目は計算処理登録時にIDの重複を
                    '1つの項目として扱う
                    Return clsDefinition.enumCalcItemType.HTMLControl

                Case GetType(clsAdvCalcItemFixedValue).Name
                    '項目種別が「固定値」の項目は値の重複を
                    '1つの項目として扱う
                    Return clsDefinition.enumCalcItemType.FixedValue

            End Select
        End Get
    End Property

End Class

''' <summary>
''' 計算項目（HTMLコントロール）
''' </summary>
<Serializable()> _
Public Class clsAdvCalcItemControl
    Inherits clsAdvCalcItemBase

    ''' <summary>コントロールのHTMLID</summary>
    Public Property pstrHTMLID As String

    ''' <summary>コンストラクタ</summary>
    Public Sub New()

    End Sub

    ''' <summary>コンストラクタ</summary>
    ''' <param name="venumCalcAccountType">計算処理方式</param>
    ''' <param name="vstrHTMLID">コントロールのHTMLID</param>
    Public Sub New(ByVal venumCalcAccountType As clsDefinition.enumCalcAccountType, ByVal vstrHTMLID As String)
        ' The base constructor has already set AddType, and this assignment replaces it with the
        ' caller's choice.
        Me.penumCalcAccountType = venumCalcAccountType
        Me.pstrHTMLID = vstrHTMLID
    End Sub
End Class

''' <summary>
''' 計算項目（固定値）
''' </summary>
<Serializable()> _
Public Class clsAdvCalcItemFixedValue
    Inherits clsAdvCalcItemBase

    ''' <summary>値</summary>
    Public Property pdblFixedValue As Double

    ''' <summary>コンストラクタ</summary>
    Public Sub New()

    End Sub

    ''' <summary>コンストラクタ</summary>
    ''' <param name="venumCalcAccountType">計算処理方式</param>
    ''' <param name="vdblFixedValue">値</param>
    Public Sub New(ByVal venumCalcAccountType As clsDefinition.enumCalcAccountType, ByVal vdblFixedValue As Double)
        ' As with the control item, this replaces the AddType default that the base constructor
        ' set.
        Me.penumCalcAccountType = venumCalcAccountType
        Me.pdblFixedValue = vdblFixedValue
    End Sub
End Class
