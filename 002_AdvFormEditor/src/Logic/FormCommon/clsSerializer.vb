Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports AdvFormEditor.Entity.Base
Imports AdvFormEditor.Entity.Block
Imports AdvFormEditor.Entity.Control
Imports AdvFormEditor.Entity.Item
Imports AdvFormEditor.Entity.Line
Imports System.Runtime.CompilerServices
Imports System.Xml.Serialization


Namespace Logic.FormCommon
''' <summary>
''' シリアライズクラス
''' </summary>
''' <remarks></remarks>
Public Class clsSerializer

    ''' <summary>
    ''' シリアライズXML
    ''' </summary>
    ''' <param name="vobjForm">シリアライズするフォーム</param>
    ''' <param name="vstrPath">保存先パス</param>
    ''' <remarks></remarks>
    Public Shared Sub SerializeFormXML(vobjForm As clsForm, vstrPath As String)

        ' FileMode.Create replaces any existing file at vstrPath, so the written XML always
        ' overwrites the earlier content instead of being appended to it.
        Dim objFile As New System.IO.FileStream(vstrPath, System.IO.FileMode.Create)
        Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(clsForm))

        Try
            ' XmlSerializer writes only the public read/write members of clsForm and the objects
            ' it holds. The Finally closes the file even if serialization throws, which can leave
            ' a partly written file on disk.
            serializer.Serialize(objFile, vobjForm)
        Finally
            objFile.Close()
        End Try

        objFile = Nothing
        serializer = Nothing

    End Sub

    ''' <summary>
    ''' シリアライズXMLからハッシュを取得
    ''' </summary>
    ''' <param name="vobjForm">シリアライズするフォーム</param>
    ''' <remarks></remarks>
    Public Shared Function GetHash(vobjForm As clsForm) As String

        ' GetHash writes the form as XML to a fixed file in the startup folder, hashes that file's
        ' bytes and then deletes it. Because the name never changes, every call writes to and
        ' removes the same path.
        Dim strPath As String = System.Windows.Forms.Application.StartupPath & "\FormXMLHash.xml"
        ' Create mode truncates any file left behind by an earlier call, so the hash covers only
        ' this form's XML.
        Dim objFile As New System.IO.FileStream(strPath, System.IO.FileMode.Create)
        Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(clsForm))

        Try
            serializer.Serialize(objFile, vobjForm)
        Finally
            objFile.Close()
        End Try

        objFile = Nothing
        serializer = Nothing

        ' The file is reopened read-only after the write stream has closed, so the hash covers the
        ' complete, flushed XML. FileShare.ReadWrite allows other handles on the file to stay
        ' open.
        objFile = New System.IO.FileStream(strPath, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite)
        Dim hash() As Byte
        Try
            Dim sha1 As _
                New System.Security.Cryptography.SHA1CryptoServiceProvider()
            ' ComputeHash reads the stream to its end and returns a 20-byte SHA-1 digest.
            hash = sha1.ComputeHash(objFile)
        Finally
            objFile.Close()
        End Try
        ' BitConverter gives uppercase byte pairs joined by hyphens. For example, the bytes 0xAB
        ' and 0x01 become "AB-01", and lowering it and dropping the hyphens gives "ab01". The
        ' result is always a 40-character lowercase hex string, and forms whose XML output is
        ' identical get the same string.
        Dim strHash As String = BitConverter.ToString(hash).ToLower() _
            .Replace("-", "")

        ' A failed delete is only logged, and the computed hash is still returned. Any leftover
        ' file is truncated by the next call's Create.
        Try
            'ハッシュファイル削除
            System.IO.File.Delete(strPath)
        Catch ex As Exception
            basAdvEditCommon.basWfs_CommonErrMsgLog("ハッシュファイルの削除に失敗しました", ex.Message)
        End Try

        Return strHash

    End Function

    ''' <summary>
    ''' シリアライズXML
    ''' </summary>
    ''' <param name="vobjFormLayout">シリアライズするフォーム</param>
    ''' <param name="vstrPath">保存先パス</param>
    ''' <remarks></remarks>
    Public Shared Sub SerializeFormLayoutXML(vobjFormLayout As clsAdvBlockLayout, vstrPath As String)

        ' This follows the same steps as SerializeFormXML but for a clsAdvBlockLayout graph, and
        ' Create mode again truncates an existing file.
        Dim objFile As New System.IO.FileStream(vstrPath, System.IO.FileMode.Create)
        Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(clsAdvBlockLayout))

        serializer.Serialize(objFile, vobjFormLayout)

        objFile.Close()

        objFile = Nothing
        serializer = Nothing

    End Sub

    ''' <summary>
    ''' シリアライズ
    ''' </summary>
    ''' <param name="vobjForm">シリアライズするフォーム</param>
    ''' <remarks></remarks>
    Public Shared Function SerializeForm(vobjForm As clsForm) As MemoryStream

        ' Binary serialization captures the whole object graph, private fields included, unlike
        ' the XML methods here. Every type reached from vobjForm must be marked serializable, or
        ' Serialize throws SerializationException.
        Dim objMemStream As New MemoryStream
        Dim objBinaryFormatter As New BinaryFormatter

        objBinaryFormatter.Serialize(objMemStream, vobjForm)
        ' The stream is rewound to position 0 so it can be passed straight to the matching
        ' DeSerialize method, which reads from the current position. Left at the end, Deserialize
        ' would find no data and throw.
        objMemStream.Seek(0, SeekOrigin.Begin)
        Return objMemStream

    End Function
    ''' <summary>
    ''' シリアライズ
    ''' </summary>
    ''' <param name="vobjAdvBranchKeyData">シリアライズする条件分岐キーデータ</param>
    ''' <remarks></remarks>
    Public Shared Function SerializeAdvBranchKeyData(vobjAdvBranchKeyData As clsAdvBranchKeyData) As MemoryStream

        ' This uses the same steps as SerializeForm, and the result is read back by
        ' DeSerializeAdvBranchKeyData.
        Dim objMemStream As New MemoryStream
        Dim objBinaryFormatter As New BinaryFormatter

        objBinaryFormatter.Serialize(objMemStream, vobjAdvBranchKeyData)
        objMemStream.Seek(0, SeekOrigin.Begin)
        Return objMemStream

    End Function
    ''' <summary>
    ''' シリアライズ
    ''' </summary>
    ''' <param name="vobjAdvConditionData">シリアライズする条件データ</param>
    ''' <remarks></remarks>
    Public Shared Function SerializeAdvConditionData(vobjAdvConditionData As clsAdvConditionData) As MemoryStream

        ' The result is meant for DeSerializeAdvConditionData, and it arrives already rewound.
        Dim objMemStream As New MemoryStream
        Dim objBinaryFormatter As New BinaryFormatter

        objBinaryFormatter.Serialize(objMemStream, vobjAdvConditionData)
        objMemStream.Seek(0, SeekOrigin.Begin)
        Return objMemStream

    End Function
    ''' <summary>
    ''' シリアライズ
    ''' </summary>
    ''' <param name="vobjBlock">シリアライズするブロック</param>
    ''' <remarks></remarks>
    Public Shared Function SerializeBlock(vobjBlock As clsBlockCtrl) As MemoryStream

        ' The stream carries the whole block graph, so DeSerializeBlock returns an independent
        ' copy rather than the original instance.
        Dim objMemStream As New MemoryStream
        Dim objBinaryFormatter As New BinaryFormatter

        objBinaryFormatter.Serialize(objMemStream, vobjBlock)
        objMemStream.Seek(0, SeekOrigin.Begin)
        Return objMemStream

    End Function

    ''' <summary>
    ''' シリアライズ
    ''' </summary>
    ''' <param name="vobjLine">シリアライズするLine</param>
    ''' <remarks></remarks>
    Public Shared Function SerializeLine(vobjLine As clsLineCtrl) As MemoryStream

        ' This pairs with DeSerializeLine, and the same rewind rule applies.
        Dim objMemStream As New MemoryStream
        Dim objBinaryFormatter As New BinaryFormatter

        objBinaryFormatter.Serialize(objMemStream, vobjLine)
        objMemStream.Seek(0, SeekOrigin.Begin)
        Return objMemStream

    End Function
    ''' <summary>
    ''' シリアライズ
    ''' </summary>
    ''' <param name="vobjLine">シリアライズするMultiLine制御</param>
    ''' <remarks></remarks>
    Public Shared Function SerializeMultiLineCtrl(vobjLine As clsMultiLineCtrl) As MemoryStream

        ' This pairs with DeSerializeMultiLineCtrl, not DeSerializeMultiLine, because the two
        ' types differ.
        Dim objMemStream As New MemoryStream
        Dim objBinaryFormatter As New BinaryFormatter

        objBinaryFormatter.Serialize(objMemStream, vobjLine)
        objMemStream.Seek(0, SeekOrigin.Begin)
        Return objMemStream

    End Function
    ''' <summary>
    ''' シリアライズ
    ''' </summary>
    ''' <param name="vobjLine">シリアライズするMultiLineアイテム</param>
    ''' <remarks></remarks>
    Public Shared Function SerializeMultiLine(vobjLine As clsMultiLine) As MemoryStream

        ' This pairs with DeSerializeMultiLine.
        Dim objMemStream As New MemoryStream
        Dim objBinaryFormatter As New BinaryFormatter

        objBinaryFormatter.Serialize(objMemStream, vobjLine)
        objMemStream.Seek(0, SeekOrigin.Begin)
        Return objMemStream

    End Function


    ''' <summary>
    ''' シリアライズ
    ''' </summary>
    ''' <param name="vobjLabel">シリアライズするタイトルラベル</param>
    ''' <remarks></remarks>
    Public Shared Function SerializeLabel(vobjLabel As clsStyleBlockLabel) As MemoryStream

        ' This pairs with DeSerializeLabel, and every object reachable from the label must be
        ' serializable.
        Dim objMemStream As New MemoryStream
        Dim objBinaryFormatter As New BinaryFormatter

        objBinaryFormatter.Serialize(objMemStream, vobjLabel)
        objMemStream.Seek(0, SeekOrigin.Begin)
        Return objMemStream

    End Function

    ''' <summary>
    ''' シリアライズ
    ''' </summary>
    ''' <param name="vobjCtrl">シリアライズする制御</param>
    ''' <remarks></remarks>
    Public Shared Function SerializeCtrl(vobjCtrl As clsControl) As MemoryStream

        ' The stream records the runtime type of vobjCtrl. A derived control passed here therefore
        ' comes back from DeSerializeCtrl as that derived type.
        Dim objMemStream As New MemoryStream
        Dim objBinaryFormatter As New BinaryFormatter

        objBinaryFormatter.Serialize(objMemStream, vobjCtrl)
        objMemStream.Seek(0, SeekOrigin.Begin)
        Return objMemStream

    End Function


    ''' <summary>
    ''' デシリアライズXML
    ''' </summary>
    ''' <param name="vstrPath">デシリアライズするパス</param>
    ''' <remarks></remarks>
    Public Shared Function DeSerializeFormXML(vstrPath As String) As clsForm

        ' FileMode.Open throws FileNotFoundException when the path is missing, so no empty form is
        ' ever returned for an absent file.
        Dim objFile As New System.IO.FileStream(vstrPath, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite) '2021/08/24 保存時にプロセスが立ち上がっているとデータが呼べなくなるため変更 機能追加_項目定義の場所を参考し修正
        Dim objForm As clsForm
        Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(clsForm))

        Try
            ' Deserialize returns Object, and assigning it to clsForm relies on an implicit
            ' narrowing conversion. Malformed XML raises InvalidOperationException, and the
            ' Finally still closes the file.
            objForm = serializer.Deserialize(objFile)
        Finally
            objFile.Close()
        End Try

        objFile = Nothing
        serializer = Nothing

        Return objForm

    End Function

    ''' <summary>
    ''' フォームレイアウトデシリアライズXML
    ''' </summary>
    ''' <param name="vstrPath">デシリアライズするパス</param>
    ''' <remarks></remarks>
    Public Shared Function DeSerializeFormLayoutXML(vstrPath As String) As clsAdvBlockLayout

        ' Given only a mode, FileStream opens for read and write with FileShare.Read. The file
        ' must therefore be writable and must not be held open for writing elsewhere.
        Dim objFile As New System.IO.FileStream(vstrPath, System.IO.FileMode.Open)
        Dim objFormLayout As clsAdvBlockLayout
        Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(clsAdvBlockLayout))

        Try
            ' An XML root element that does not match clsAdvBlockLayout throws
            ' InvalidOperationException, and the file is still closed.
            objFormLayout = serializer.Deserialize(objFile)
        Finally
            objFile.Close()
        End Try

        objFile = Nothing
        serializer = Nothing

        Return objFormLayout

    End Function


    ''' <summary>
    ''' デシリアライズ
    ''' </summary>
    ''' <param name="vMemStream">デシリアライズするストリーム</param>
    ''' <remarks></remarks>
    Public Shared Function DeSerializeForm(vMemStream As MemoryStream) As clsForm

        Dim Formatter As New BinaryFormatter
        ' Reading starts at the stream's current position, so the stream must sit at the start of
        ' the data, as the Serialize methods leave it. Assigning to the function name sets the
        ' return value. A stream holding a different type fails the implicit cast with
        ' InvalidCastException.
        DeSerializeForm = Formatter.Deserialize(vMemStream)

    End Function
    ''' <summary>
    ''' デシリアライズ
    ''' </summary>
    ''' <param name="vMemStream">デシリアライズするストリーム</param>
    ''' <remarks></remarks>
    Public Shared Function DeSerializeBlock(vMemStream As MemoryStream) As clsBlockCtrl

        Dim Formatter As New BinaryFormatter
        ' The stream must contain a clsBlockCtrl graph, for example one produced by
        ' SerializeBlock.
        DeSerializeBlock = Formatter.Deserialize(vMemStream)

    End Function
    ''' <summary>
    ''' デシリアライズ
    ''' </summary>
    ''' <param name="vMemStream">デシリアライズするストリーム</param>
    ''' <remarks></remarks>
    Public Shared Function DeSerializeLine(vMemStream As MemoryStream) As clsLineCtrl

        Dim Formatter As New BinaryFormatter
        ' This expects the output of SerializeLine. Each call consumes the stream up to the end of
        ' one object, so the same stream cannot be deserialized twice without rewinding it.
        DeSerializeLine = Formatter.Deserialize(vMemStream)

    End Function
    ''' <summary>
    ''' デシリアライズ
    ''' </summary>
    ''' <param name="vMemStream">デシリアライズするストリーム</param>
    ''' <remarks></remarks>
    Public Shared Function DeSerializeMultiLine(vMemStream As MemoryStream) As clsMultiLine

        Dim Formatter As New BinaryFormatter
        ' This expects a clsMultiLine stream from SerializeMultiLine.
        DeSerializeMultiLine = Formatter.Deserialize(vMemStream)

    End Function
    ''' <summary>
    ''' デシリアライズ
    ''' </summary>
    ''' <param name="vMemStream">デシリアライズするストリーム</param>
    ''' <remarks></remarks>
    Public Shared Function DeSerializeMultiLineCtrl(vMemStream As MemoryStream) As clsMultiLineCtrl

        Dim Formatter As New BinaryFormatter
        ' This expects a clsMultiLineCtrl stream from SerializeMultiLineCtrl.
        DeSerializeMultiLineCtrl = Formatter.Deserialize(vMemStream)

    End Function

    ''' <summary>
    ''' デシリアライズ
    ''' </summary>
    ''' <param name="vMemStream">デシリアライズするストリーム</param>
    ''' <remarks></remarks>
    Public Shared Function DeSerializeLabel(vMemStream As MemoryStream) As clsStyleBlockLabel

        Dim Formatter As New BinaryFormatter
        ' This expects a clsStyleBlockLabel stream from SerializeLabel.
        DeSerializeLabel = Formatter.Deserialize(vMemStream)

    End Function

    ''' <summary>
    ''' デシリアライズ
    ''' </summary>
    ''' <param name="vMemStream">デシリアライズするストリーム</param>
    ''' <remarks></remarks>
    Public Shared Function DeSerializeCtrl(vMemStream As MemoryStream) As clsControl

        Dim Formatter As New BinaryFormatter
        ' The declared return type is clsControl, but the object keeps the runtime type written by
        ' SerializeCtrl.
        DeSerializeCtrl = Formatter.Deserialize(vMemStream)

    End Function



    ''' <summary>
    ''' 履歴デシリアライズXML
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function DeSerializeHistoryXML() As ArrayList

        ' The history file name is fixed in the startup folder, and FileMode.Open throws if the
        ' file does not exist.
        Dim strPath As String = System.Windows.Forms.Application.StartupPath & "\FormHistory.xml"
        Dim objFile As New System.IO.FileStream(strPath, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite) '2021/08/24 保存時にプロセスが立ち上がっているとデータが呼べなくなるため変更 機能追加_項目定義の場所を参考し修正
        Dim objForm As ArrayList
        Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(ArrayList))

        Try
            ' The whole file is read into one ArrayList. Malformed XML throws
            ' InvalidOperationException after the Finally has closed the file.
            objForm = serializer.Deserialize(objFile)
        Finally
            objFile.Close()
        End Try

        objFile = Nothing
        serializer = Nothing

        Return objForm

    End Function

    ''' <summary>
    ''' デシリアライズ
    ''' </summary>
    ''' <param name="vMemStream">デシリアライズするストリーム</param>
    ''' <remarks></remarks>
    Public Shared Function DeSerializeAdvBranchKeyData(vMemStream As MemoryStream) As clsAdvBranchKeyData

        Dim Formatter As New BinaryFormatter
        ' This expects a stream from SerializeAdvBranchKeyData, positioned at its start.
        DeSerializeAdvBranchKeyData = Formatter.Deserialize(vMemStream)

    End Function
    ''' <summary>
    ''' デシリアライズ
    ''' </summary>
    ''' <param name="vMemStream">デシリアライズするストリーム</param>
    ''' <remarks></remarks>
    Public Shared Function DeSerializeAdvConditionData(vMemStream As MemoryStream) As clsAdvConditionData

        Dim Formatter As New BinaryFormatter
        ' This expects a stream from SerializeAdvConditionData, positioned at its start.
        DeSerializeAdvConditionData = Formatter.Deserialize(vMemStream)

    End Function

    ''' <summary>
    ''' シリアライズ
    ''' </summary>
    ''' <param name="vObject">シリアライズするオブジェクト</param>
    ''' <returns></returns>
    ''' <remarks>2021/01/05　機能追加_控除パターン変更条件追加</remarks>
    Public Shared Function SerializeObject(Of T)(vObject As T) As MemoryStream

        ' This is the generic counterpart of the typed Serialize methods. T has no constraint, so
        ' a non-serializable type compiles but fails when the method runs.
        Dim objMemStream As New MemoryStream
        Dim objBinaryFormatter As New BinaryFormatter

        objBinaryFormatter.Serialize(objMemStream, vObject)
        objMemStream.Seek(0, SeekOrigin.Begin)
        Return objMemStream

    End Function

    ''' <summary>
    ''' シリアライズ
    ''' </summary>
    ''' <param name="vobjColumn">シリアライズする列</param>
    ''' <remarks></remarks>
    Public Shared Function SerializeColumnCtrl(vobjColumn As clsColumnCtrl) As MemoryStream

        ' This pairs with DeSerializeColumnCtrl.
        Dim objMemStream As New MemoryStream
        Dim objBinaryFormatter As New BinaryFormatter

        objBinaryFormatter.Serialize(objMemStream, vobjColumn)
        objMemStream.Seek(0, SeekOrigin.Begin)
        Return objMemStream

    End Function

    ''' <summary>
    ''' デシリアライズ
    ''' </summary>
    ''' <param name="vMemStream">デシリアライズするストリーム</param>
    ''' <returns></returns>
    ''' <remarks>2021/01/05　機能追加_控除パターン変更条件追加</remarks>
    Public Shared Function DeSerializeObject(Of T)(vMemStream As MemoryStream) As T

        Dim Formatter As New BinaryFormatter
        ' CType throws InvalidCastException when the stream holds an object that cannot be
        ' converted to T.
        Return CType(Formatter.Deserialize(vMemStream), T)

    End Function

    ''' <summary>
    ''' デシリアライズ
    ''' </summary>
    ''' <param name="vMemStream">デシリアライズするストリーム</param>
    ''' <remarks></remarks>
    Public Shared Function DeSerializeColumn(vMemStream As MemoryStream) As clsColumn

        Dim Formatter As New BinaryFormatter
        ' This accepts any stream holding a clsColumn graph, for example one written by
        ' SerializeObject(Of clsColumn).
        DeSerializeColumn = Formatter.Deserialize(vMemStream)

    End Function

    ''' <summary>
    ''' デシリアライズ
    ''' </summary>
    ''' <param name="vMemStream">デシリアライズするストリーム</param>
    ''' <remarks></remarks>
    Public Shared Function DeSerializeColumnCtrl(vMemStream As MemoryStream) As clsColumnCtrl

        Dim Formatter As New BinaryFormatter
        ' This expects a stream from SerializeColumnCtrl.
        DeSerializeColumnCtrl = Formatter.Deserialize(vMemStream)

    End Function


    ''' <summary>
    ''' シリアライズXMLのStringを取得 機能追加_スタイル検証
    ''' </summary>
    ''' <param name="vobjForm">シリアライズするフォーム</param>
    ''' <remarks></remarks>
    Public Shared Function SerializeFormXMLString(vobjForm As clsForm) As String

        ' The XML is written into memory and read back as text, giving the form's XML without
        ' touching the file system.
        Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(clsForm))
        Dim strFileStream As New System.IO.MemoryStream
        Dim objFile As New System.IO.StreamWriter(strFileStream)
        serializer.Serialize(strFileStream, vobjForm)

        ' The stream is rewound so the reader starts at the XML declaration. StreamReader detects
        ' the encoding mark written by the serializer and drops it from the returned text.
        strFileStream.Seek(0, SeekOrigin.Begin)
        Dim objReader As New System.IO.StreamReader(strFileStream)
        Dim strFile As String = objReader.ReadToEnd
        ' Closing the reader also closes the underlying MemoryStream.
        objReader.Close()
        objFile.Close()
        Return strFile

    End Function

    ''' <summary>
    ''' デシリアライズXML（FileStrに変換）機能追加_スタイル検証
    ''' </summary>
    ''' <param name="vstrFile">デシリアライズするファイル</param>
    ''' <remarks></remarks>
    Public Shared Function DeSerializeFormXMLString(vstrFile As String) As clsForm

        ' This reads a form back from XML text, for example text returned by
        ' SerializeFormXMLString, completing an in-memory round trip.
        Dim objFile As New System.IO.StringReader(vstrFile)
        Dim objForm As clsForm
        Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(clsForm))

        ' Malformed text, or text whose root element does not match clsForm, throws
        ' InvalidOperationException.
        objForm = serializer.Deserialize(objFile)
        objFile.Close()

        objFile = Nothing
        serializer = Nothing
        Return objForm

    End Function

    ''' <summary>
    ''' デシリアライズXMLのStringを取得 機能追加_スタイル検証
    ''' </summary>
    ''' <param name="vstrPath">デシリアライズするパス</param>
    ''' <remarks></remarks>
    Public Function DeSerializeFormStringChange(vstrPath As String) As String

        ' This is an instance method, unlike the rest of the class, so callers need a
        ' clsSerializer object. It returns the file's raw text without parsing it.
        Dim objFile As New System.IO.FileStream(vstrPath, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite)
        Dim objReader As New System.IO.StreamReader(objFile)
        ' StreamReader decodes as UTF-8 by default and honours a byte-order mark if the file has
        ' one.
        Dim strFile As String = objReader.ReadToEnd
        objFile.Close()

        objFile = Nothing
        objReader.Close()
        objReader = Nothing
        Return strFile

    End Function
    ''' <summary>
    ''' オブジェクトの複製
    ''' </summary>
    ''' <typeparam name="T">オブジェクトの型</typeparam>
    ''' <param name="vObject">複製するオブジェクト</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CopyObject(Of T)(vObject As T) As T
        ' Nothing in gives Nothing out without touching the formatter. For a value-type T this
        ' check is always false.
        If vObject Is Nothing Then
            Return Nothing
        End If

        Dim objMemStream As New MemoryStream
        Dim objBinaryFormatter As New BinaryFormatter

        ' Serializing and then deserializing through one memory stream builds a new graph with no
        ' references shared with vObject, nested collections included. Every object in the graph
        ' must be serializable.
        objBinaryFormatter.Serialize(objMemStream, vObject)
        objMemStream.Seek(0, SeekOrigin.Begin)
        ' The same formatter instance reads back what it just wrote. The rewind on the line before
        ' is what lets it find the data.
        Dim retObject As T = CType(objBinaryFormatter.Deserialize(objMemStream), T)

        Return retObject
    End Function

    ''' <summary>
    ''' オブジェクトの複製（シリアライズXML）
    ''' </summary>
    ''' <typeparam name="T">オブジェクトの型</typeparam>
    ''' <param name="vObject">複製するオブジェクト</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CopyObjectXML(Of T, U)(vObject As T) As U

        ' This converts through XML: the XML written for T is read back as U. Members match by
        ' element name, and elements unknown to U are ignored. U's root element must match T's,
        ' which by default is the type name unless attributes change it; otherwise Deserialize
        ' throws InvalidOperationException.
        Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(T))
        Dim memStream As New MemoryStream
        Dim objFile As New StreamWriter(memStream)

        ' Only the public read/write members of T reach the XML, so when T and U are the same the
        ' copy omits private state, unlike CopyObject.
        serializer.Serialize(memStream, vObject)

        memStream.Seek(0, SeekOrigin.Begin)
        Dim objReader As New System.IO.StreamReader(memStream)
        Dim strFile As String = objReader.ReadToEnd
        objReader.Close()
        objFile.Close()
        Dim reader As New StringReader(strFile)

        serializer = New System.Xml.Serialization.XmlSerializer(GetType(U))
        Dim objDeObject As U
        ' The XML is read back from a string, because closing the reader on the line above has
        ' already closed memStream.
        objDeObject = CType(serializer.Deserialize(reader), U)
        reader.Close()

        reader = Nothing
        serializer = Nothing

        Return objDeObject

    End Function

    ''' <summary>
    ''' バイナリデータに直列化する
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="vObject">直列化するオブジェクト</param>
    ''' <param name="vstrPath">バイナリデータを保存するパス</param>
    ''' <remarks></remarks>
    Public Shared Sub SerializeBinary(Of T)(vObject As T, vstrPath As String)

        ' This is the binary counterpart of SerializeFormXML for any type, and Create mode
        ' truncates an existing file.
        Dim objFile As New System.IO.FileStream(vstrPath, System.IO.FileMode.Create)
        Dim serializer As New BinaryFormatter

        serializer.Serialize(objFile, vObject)

        objFile.Close()

        objFile = Nothing
        serializer = Nothing

    End Sub

    ''' <summary>
    ''' バイナリデータを逆直列化する
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="vstrPath">バイナリデータを読み込むパス</param>
    ''' <remarks></remarks>
    Public Shared Function DeSerializeBinary(Of T)(vstrPath As String) As T

        ' With only a mode given, the file must exist and be writable, because FileStream opens it
        ' for read and write with FileShare.Read.
        Dim objFrmStream As New FileStream(vstrPath, FileMode.Open)
        Dim objBinaryFormatter As New BinaryFormatter
        Dim retObject As T
        Try
            ' The file must hold data written by SerializeBinary for a compatible type. Otherwise
            ' Deserialize or CType throws, and the Finally still closes the stream.
            retObject = CType(objBinaryFormatter.Deserialize(objFrmStream), T)
        Finally
            objFrmStream.Close()
        End Try

        Return retObject
    End Function

End Class
End Namespace
