Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

''' <summary>
''' A page holding the form frmFormData, as the generated mobile page does; rendering the form
''' writes the page's startup scripts at its end.
''' </summary>
Friend Module basTestPage
    Friend Function mCreatePage() As Page
        Dim objPage As New Page With {.EnableEventValidation = False}
        objPage.Controls.Add(New HtmlForm With {.ID = "frmFormData"})
        Return objPage
    End Function

    Friend Function mRender(ByVal vobjControl As Control) As String
        Dim objWriter As New StringWriter
        vobjControl.RenderControl(New HtmlTextWriter(objWriter))
        Return objWriter.ToString
    End Function

    ''' <summary>Script lines as StringBuilder.AppendLine writes them.</summary>
    Friend Function mLines(ParamArray vastrLine() As String) As String
        Return String.Join(Environment.NewLine, vastrLine) & Environment.NewLine
    End Function
End Module
