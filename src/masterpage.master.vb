''' <summary>
''' Code-behind of the master page (/admin/masterpage.master) that every admin page names. The
''' compiled class ASP.masterpage builds the placeholder and writes the page around it.
''' </summary>
Partial Public Class masterpage
    Inherits System.Web.UI.MasterPage

    ''' <summary>
    ''' The export type of this request ("" for the normal page). The list pages set it in
    ''' Page_Init, before anything is rendered; the master reads it at render time.
    ''' </summary>
    Public ReadOnly Property ExportType() As String
        Get
            Return LCase(If(AspNetMaker9_Travel_System_Centralized.gsExport, ""))
        End Get
    End Property

    ''' <summary>
    ''' A phrase from the language file for the menu, or the given text when no page object or
    ''' phrase is there.
    ''' </summary>
    Public Function PhraseOr(ByVal id As String, ByVal fallback As String) As String
        Try
            Dim pg As AspNetMaker9_Travel_System_Centralized.AspNetMakerPage = AspNetMaker9_Travel_System_Centralized.CurrentPage
            If pg IsNot Nothing AndAlso pg.Language IsNot Nothing Then
                Dim s As String = pg.Language.Phrase(id)
                If Not String.IsNullOrEmpty(s) Then Return s
            End If
        Catch
        End Try
        Return fallback
    End Function

    ''' <summary>
    ''' A table's caption from the language file for the menu, or the given text when no page
    ''' object or phrase is there.
    ''' </summary>
    Public Function TableCaption(ByVal tableVar As String, ByVal fallback As String) As String
        Try
            Dim pg As AspNetMaker9_Travel_System_Centralized.AspNetMakerPage = AspNetMaker9_Travel_System_Centralized.CurrentPage
            If pg IsNot Nothing AndAlso pg.Language IsNot Nothing Then
                Dim s As String = pg.Language.TablePhrase(tableVar, "TblCaption")
                If Not String.IsNullOrEmpty(s) Then Return s
            End If
        Catch
        End Try
        Return fallback
    End Function
End Class
