Imports System
Imports AdvFormEditor.Common.Definition
Imports AdvFormEditor.Logic.FormControl

Namespace Entity.Base
''' <summary>
'''　アドバンスドフォーム：配列仮想クラス
''' </summary>
''' <remarks>
''' 項目編集と分岐編集の選択を管理するクラス
''' </remarks>
<Serializable()> _
Public Class clsArrayDummy
    ''' <summary>仮想ノードのテキスト</summary>
    Private _pstrDummy As String = "配列0"

    ''' <summary> 配列の小分類を保存するプロパティ </summary>
    Private _pshtType As Short = 0

    ''' <summary> 配列の大分類を保存するプロパティ</summary>
    Private _pshtKind As Short = 0

    ''' <summary> フォーム部品の種類を保存するプロパティ</summary>
    Private _pshtCtrlType As Short = 0


    '-------------------clsArrayDummy----------------------
    '機能：コンストラクタ
    '引数：なし
    '戻値：なし
    '備考：
    '-------------------------------------------------
    '作成：2008/02/20

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
    End Sub


    '-------------------Public Clone------------------------
    '機能：配列仮想クラスコピー
    '引数：なし
    '戻値：クラスコピー
    '備考：
    '-------------------------------------------------
    '作成：2008/02/20
    ''' <summary>  
    ''' 配列仮想クラスコピー
    ''' </summary>
    ''' <returns>コピー結果</returns>
    ''' <remarks>
    ''' </remarks>
    Public Function Clone() As AdvFormEditor.Entity.Base.clsArrayDummy
        ' Every field is a Short or a String, so the copy shares nothing with the original that
        ' can change under it. A field added to this class must also be copied here, or the clone
        ' gets the field's default.
        Clone = New AdvFormEditor.Entity.Base.clsArrayDummy
        ' Values are read from the backing fields and written through the properties. The setters
        ' only store the value, so both paths give the same result.
        Clone.pshtKind = Me._pshtKind
        Clone.pshtType = Me._pshtType
        Clone.pstrDummy = Me._pstrDummy
        Clone.pshtCtrlType = Me._pshtCtrlType
    End Function

    ''' <summary>
    ''' 仮想ノードのテキストへアクセスするプロパティ
    ''' </summary>
    ''' <remarks></remarks>
    Public Property pstrDummy() As String
        Get
            Return _pstrDummy
        End Get
        Set(ByVal value As String)
            _pstrDummy = value
        End Set
    End Property

    ''' <summary>
    ''' 配列の小分類へアクセスするプロパティ
    ''' </summary>
    ''' <remarks></remarks>
    Public Property pshtType() As Short
        Get
            Return _pshtType
        End Get
        Set(ByVal value As Short)
            _pshtType = value
        End Set
    End Property

    ''' <summary>
    ''' 配列大分類へアクセスするプロパティ
    ''' </summary>
    ''' <remarks></remarks>
    Public Property pshtKind() As Short
        Get
            Return _pshtKind
        End Get
        Set(ByVal value As Short)
            _pshtKind = value
        End Set
    End Property

    ''' <summary>
    ''' フォーム部品の種類へアクセスするプロパティ
    ''' </summary>
    ''' <remarks></remarks>
    Public Property pshtCtrlType() As Short
        Get
            Return _pshtCtrlType
        End Get
        Set(ByVal value As Short)
            _pshtCtrlType = value
        End Set
    End Property
End Class
End Namespace
