Option Compare Text

Imports System.IO

''' <summary>
''' Finds the Word templates shipped in the Templates folder next to the program: each *.dot file is
''' one template, named by its file name, and all of them use Word's built-in style names.
''' </summary>
Public Class TemplateHelper
    Private Const defaultTemplateName As String = "Classic"
    Private Shared ReadOnly templateFolder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Templates")

    ''' <summary>
    ''' A VB Collection, indexed from 1, of the templates in name order.
    ''' </summary>
    Public Function getAvailableTemplates() As Collection
        Dim templates As New Collection
        Dim templateFiles() As String = Directory.GetFiles(templateFolder, "*.dot")
        Array.Sort(templateFiles)
        For Each templateFile As String In templateFiles
            templates.Add(newDocumentTemplate(Path.GetFileNameWithoutExtension(templateFile), templateFile))
        Next
        Return templates
    End Function

    ''' <summary>
    ''' The template of that name, or the default one when there is none by that name.
    ''' </summary>
    Public Shared Function getDocumentTemplate(ByVal name As String) As DocumentTemplate
        For Each template As DocumentTemplate In New TemplateHelper().getAvailableTemplates()
            If template.templateName = name Then
                Return template
            End If
        Next
        Return getDefaultDocTemplate()
    End Function

    Public Shared Function getDefaultDocTemplate() As DocumentTemplate
        Return newDocumentTemplate(defaultTemplateName, Path.Combine(templateFolder, defaultTemplateName & ".dot"))
    End Function

    Private Shared Function newDocumentTemplate(ByVal name As String, ByVal path As String) As DocumentTemplate
        Dim template As New DocumentTemplate
        template.templateName = name
        template.templatePath = path
        template.heading1StyleName = "Heading 1"
        template.heading2StyleName = "Heading 2"
        template.heading3StyleName = "Heading 3"
        template.heading4StyleName = "Heading 4"
        template.normalStyleName = "Normal"
        template.tOCStyleName = "TOC 1"
        template.propertyTitleStyleName = "RM_Property_Title_Style"
        template.tableFontStyle = "Normal"
        template.tableStyle = "Table Grid"
        Return template
    End Function
End Class
