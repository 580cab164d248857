' Stand-in for the job-number settings library (FENDADEX.EV.AF.Form.JobNo): clsAdvFrmJobNo, a job number's format as
' a list of clsAdvFrmJobNoItem parts (fixed prefix, year-month, automatic number), and the column size it needs.
' Saved with the editor's form by both XmlSerializer and BinaryFormatter.
Namespace FENDADEX.EV.AF.Form.JobNo
    <Serializable()>
    Public Class clsAdvFrmJobNo
        ''' <summary>採番の構成要素の種類</summary>
        Public Enum enumJobNumberType
            Prefix
            clsYYYYMM
            AutoJobNo
        End Enum

        ''' <summary>採番のタイミング</summary>
        Public Enum enumJobNoTimingType
            Insert
        End Enum

        Public Property paobjItem As clsAdvFrmJobNoItem()
        Public Property penumJobNoTimingType As enumJobNoTimingType

        Public Sub New()
        End Sub

        Public Sub New(ByVal vaobjItem As clsAdvFrmJobNoItem())
            paobjItem = vaobjItem
        End Sub

        ''' <summary>
        ''' 採番結果を格納する列の桁数：構成要素の桁数の合計（Prefix は文字列の長さ、年月は yyyyMM の 6 桁、
        ''' 自動番号はジョブ番号（int）の最大桁数）
        ''' </summary>
        Public Function GetColumnSize() As Integer
            Dim intSize As Integer = 0
            If paobjItem IsNot Nothing Then
                For Each objItem As clsAdvFrmJobNoItem In paobjItem
                    Select Case objItem.penumType
                        Case enumJobNumberType.Prefix
                            intSize += Len(objItem.pstrValue)
                        Case enumJobNumberType.clsYYYYMM
                            intSize += "yyyyMM".Length
                        Case enumJobNumberType.AutoJobNo
                            intSize += Integer.MaxValue.ToString().Length
                    End Select
                Next
            End If
            Return intSize
        End Function
    End Class

    <Serializable()>
    Public Class clsAdvFrmJobNoItem
        Public Property penumType As clsAdvFrmJobNo.enumJobNumberType
        ''' <summary>Prefix の文字列</summary>
        Public Property pstrValue As String = ""

        Public Sub New()
        End Sub

        Public Sub New(ByVal venumType As clsAdvFrmJobNo.enumJobNumberType, Optional ByVal vstrValue As String = "")
            penumType = venumType
            pstrValue = vstrValue
        End Sub
    End Class
End Namespace
