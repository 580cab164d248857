Imports System.Xml.Serialization
Imports System.IO

''' <summary>
''' Loads and saves the editor's shared settings as XML in a file named by ADV_XML_FILEEDITORCOM
''' under the application's base directory. Loading always returns a settings object, falling back
''' to defaults, while saving lets errors reach the caller.
''' </summary>
Public Class clsCommon
    Public Const ADV_XML_FILEEDITORCOM As String = "AdvEditorCommon.xml"

    ''' <summary>
    ''' システム設定ファイルからシリアライズ
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function mDeserializeSetting() As AdvFormEditor.Logic.Common.clsCommonSetting

        Dim objSetting As AdvFormEditor.Logic.Common.clsCommonSetting = Nothing
        Dim strFilePath As String = AppDomain.CurrentDomain.BaseDirectory & ADV_XML_FILEEDITORCOM
        Dim objSerializer As XmlSerializer = Nothing
        Dim objfile As FileStream = Nothing

        Try
            objSerializer = New XmlSerializer(GetType(AdvFormEditor.Logic.Common.clsCommonSetting))
            objfile = New FileStream(strFilePath, FileMode.Open, FileAccess.Read)
            ' Any exception here, such as a missing file or malformed XML, is swallowed and leaves
            ' objSetting as Nothing.
            objSetting = CType(objSerializer.Deserialize(objfile), AdvFormEditor.Logic.Common.clsCommonSetting)
        Catch ex As Exception
        Finally
            If Not IsNothing(objfile) Then objfile.Close()
        End Try

        ' A failed or empty load yields a new object filled by SetDeault.
        If IsNothing(objSetting) Then
            objSetting = New AdvFormEditor.Logic.Common.clsCommonSetting
            objSetting.SetDeault()
        End If

        Return objSetting

    End Function

    ''' <summary>
    ''' システム設定ファイルにシリアライズ
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub mSerializeSetting(ByVal vobjSetting As AdvFormEditor.Logic.Common.clsCommonSetting)

        Dim strFilePath As String = AppDomain.CurrentDomain.BaseDirectory & ADV_XML_FILEEDITORCOM
        Dim objSerializer As New XmlSerializer(GetType(AdvFormEditor.Logic.Common.clsCommonSetting))
        Dim objfile As FileStream = Nothing

        Try
            Dim objBuffer As New MemoryStream()
            ' Serializing into memory first means FileMode.Create, which truncates an existing
            ' file, runs only after serialization succeeds, so a serialization error leaves the
            ' old file untouched.
            objSerializer.Serialize(objBuffer, vobjSetting)
            objfile = New FileStream(strFilePath, FileMode.Create)
            objBuffer.WriteTo(objfile)
        Finally
            If Not IsNothing(objfile) Then objfile.Close()
        End Try

    End Sub

End Class
