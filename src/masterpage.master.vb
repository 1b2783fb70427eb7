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
End Class
