''' <summary>
''' Maps table names to schema names and builds the table reference for a query's FROM clause,
''' qualifying it as schema.table when a schema is known. The shared lookups scan an array of these
''' pairs, and only the first entry whose table name equals the requested one counts.
''' </summary>
Public Class clsAdvMasterTableSchema
    Property pstrTableName As String
    Property pstrSchemaName As String

    Public Sub New()

    End Sub

    Public Sub New(ByVal vstrSchemaName As String, ByVal vstrTableName As String)
        pstrSchemaName = vstrSchemaName
        pstrTableName = vstrTableName
    End Sub

    ''' <summary>
    ''' Returns the schema of the first matching entry; a null array or no match yields an empty
    ''' string.
    ''' </summary>
    Public Shared Function mGetSchemaByTableName(ByVal vobjTableSchema() As clsAdvMasterTableSchema, ByVal vstrTableName As String) As String
        If vobjTableSchema IsNot Nothing Then
            Dim objResult = vobjTableSchema.Where(Function(p) p.pstrTableName = vstrTableName)
            If objResult.Count > 0 Then
                Return objResult.ToArray()(0).pstrSchemaName
            Else
                Return ""
            End If
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' For example, an entry ("dbo", "Orders") gives "dbo.Orders"; a null array, no match or an
    ''' empty schema returns the table name unchanged.
    ''' </summary>
    Public Shared Function mGetSelectFrom(ByVal vobjTableSchema() As clsAdvMasterTableSchema, ByVal vstrTableName As String) As String
        If vobjTableSchema IsNot Nothing Then
            Dim objResult = vobjTableSchema.Where(Function(p) p.pstrTableName = vstrTableName)
            If objResult.Count > 0 Then
                If String.IsNullOrEmpty(objResult.ToArray()(0).pstrSchemaName) Then
                    Return vstrTableName
                Else
                    With objResult.ToArray()(0)
                        Return String.Format("{0}.{1}", .pstrSchemaName, .pstrTableName)
                    End With
                End If
            Else
                Return vstrTableName
            End If
        Else
            Return vstrTableName
        End If

    End Function

    ''' <summary>
    ''' Applies the same qualifying rule to a schema given directly, without any lookup.
    ''' </summary>
    Public Shared Function mGetSelectFrom(ByVal vstrTableSchemaName As String, ByVal vstrTableName As String) As String
        If String.IsNullOrEmpty(vstrTableSchemaName) Then
            Return vstrTableName
        Else
            Return String.Format("{0}.{1}", vstrTableSchemaName, vstrTableName)
        End If
    End Function


End Class
