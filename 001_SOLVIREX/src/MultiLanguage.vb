Imports System.IO

Namespace SOLVIREX
''' <summary>
''' Texts in the user's language. English keeps the texts written in the forms; another language takes
''' each id's text from its table, Language\&lt;language&gt;.xml beside the program, and an id the table
''' lacks keeps its text.
''' </summary>
Public Class MultiLanguage
    Public Enum LanguageType
        en_US
        zh_TW
    End Enum

    ''' <summary>
    ''' Ids of texts shared by every form.
    ''' </summary>
    Public Enum FormComponent
        Button = 54
    End Enum

    Private Shared loadedLanguage As String
    Private Shared ReadOnly languageTexts As New Dictionary(Of String, String)

    ''' <summary>
    ''' Kept in the registry with the program's settings; English until another is chosen.
    ''' </summary>
    Public Shared Property CurrentLanguage As String
        Get
            Return OperateRegistry.REG_SZ_GetValue(Microsoft.Win32.Registry.CurrentUser, SoftwareInfo.SubProgramRegistryConfigKey, "Language", LanguageType.en_US.ToString)
        End Get
        Set(value As String)
            OperateRegistry.REG_SZ_SetValue(Microsoft.Win32.Registry.CurrentUser, SoftwareInfo.SubProgramRegistryConfigKey, "Language", value)
        End Set
    End Property

    ''' <summary>
    ''' Sets the Text of a control, column header or item to the text of the id.
    ''' </summary>
    Public Shared Sub ComponentUpdateLangText(Component As Object, ID As Integer)
        Dim text As String = Nothing
        If Not TryGetText(ID, text) Then Exit Sub
        If TypeOf Component Is Control Then
            DirectCast(Component, Control).Text = text
        ElseIf TypeOf Component Is DevComponents.AdvTree.ColumnHeader Then
            DirectCast(Component, DevComponents.AdvTree.ColumnHeader).Text = text
        ElseIf TypeOf Component Is DevComponents.DotNetBar.BaseItem Then
            DirectCast(Component, DevComponents.DotNetBar.BaseItem).Text = text
        End If
    End Sub

    Public Shared Sub StringUpdateLangText(ByRef Text As String, ID As Integer)
        Dim languageText As String = Nothing
        If TryGetText(ID, languageText) Then Text = languageText
    End Sub

    Public Shared Sub TextBoxXWatermarkUpdateLangText(TextBoxName As DevComponents.DotNetBar.Controls.TextBoxX, ID As Integer)
        Dim text As String = Nothing
        If TryGetText(ID, text) Then TextBoxName.WatermarkText = text
    End Sub

    ''' <summary>
    ''' The table of the current language is read once, with the suite's XML reader, and kept.
    ''' </summary>
    Private Shared Function TryGetText(ID As Integer, ByRef Text As String) As Boolean
        Dim language As String = CurrentLanguage
        If language = LanguageType.en_US.ToString Then Return False
        If language <> loadedLanguage Then
            languageTexts.Clear()
            Dim tablePath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Language", $"{language}.xml")
            For Each row As DataRow In MyClsAccessXML.XMLRead2(tablePath, "Texts").Rows
                languageTexts(row("key").ToString) = row("value").ToString
            Next
            loadedLanguage = language
        End If
        Return languageTexts.TryGetValue(ID.ToString, Text)
    End Function
End Class
End Namespace
