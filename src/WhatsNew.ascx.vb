' Lists the portal's most recently modified entries in a paged grid, and on a first request
' carrying the download command it sends the browser to the entry download service. Each load and
' each page change rebuilds the grid through ShowCollection, which keeps the current page index in
' ViewState. During binding, IconHtml may set _addDMXCss, and PreRender, which runs after Load,
' reads that flag to decide whether to add the module stylesheet.
Imports System.Threading

Imports System.Web
Imports System.Web.UI.WebControls

Imports DotNetNuke
Imports DotNetNuke.Services.Exceptions

Imports Welnovel.DNN.Modules.DMX.Components
Imports Welnovel.DNN.Modules.DMX.Common

Public Class WhatsNew
       Inherits Controls.PortalModuleBase

	Protected WithEvents dgFiles As DataGrid
       ''' <summary>
       ''' Set only by IconHtml when it emits a CSS icon, and read in PreRender.
       ''' </summary>
       Private _addDMXCss As Boolean = False

#Region "Event Handlers"

       Private Sub Page_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
           Try
               ' Binds before the download check, so the grid is filled even on a request that
               ' ends in a redirect.
               ShowCollection()

               If Not Page.IsPostBack Then
                   If DMX.Common.Globals.GetAString(Request.Params("Command")) = "Core_Download" Then
                       Response.Redirect(ResolveUrl("~/DesktopModules/Welnovel/DMX/API/Entries/Download") & "?EntryId=" & Query.EntryId.ToString & "&PortalId=" & PortalId.ToString & "&Downloadmethod=attachment")
                       Exit Sub
                   End If
               End If
           Catch exc As Exception
               Exceptions.ProcessModuleLoadException(Me, exc)
           End Try
       End Sub

       Private Sub Page_PreRender(sender As System.Object, e As System.EventArgs) Handles MyBase.PreRender
           If _addDMXCss Then
               DMX.UI.Utilities.AddModuleCss(Page)
           End If
       End Sub

#End Region

#Region "DataGrid"
       Public Sub FileGridPageCommand(source As Object, e As System.Web.UI.WebControls.DataGridPageChangedEventArgs)
           ' The index is stored first so that ShowCollection applies it when it rebinds.
           ViewState("PageIndex") = e.NewPageIndex

           dgFiles.Controls.Clear()
           ShowCollection()
       End Sub

#End Region
       Private Sub ShowCollection()
           Try
               Dim uid As Integer = UserId
               ' A superuser's entries are queried as the portal administrator.
               If UserInfo.IsSuperUser Then uid = PortalSettings.AdministratorId

               ' A CategoryId of -1 means all categories, and the RowFilter is then appended after
               ' " AND ".
               If AddonSettings.CategoryId = -1 Then
                   dgFiles.DataSource = Common.Globals.ConvertDataReaderToDataTable(Data.DataProvider.Instance().GetEntriesByPortal(PortalId, uid, False, -1, True, True, True, True, True, False, Thread.CurrentThread.CurrentUICulture.Name, " AND " & AddonSettings.RowFilter, "LastModified DESC"), AddonSettings.NumberOfItems)
               Else
                   dgFiles.DataSource = Common.Globals.ConvertDataReaderToDataTable(Data.DataProvider.Instance().GetEntriesByPortalAndCategory(PortalId, AddonSettings.CategoryId, uid, False, -1, True, True, True, True, True, False, Thread.CurrentThread.CurrentUICulture.Name, AddonSettings.RowFilter, "LastModified DESC"), AddonSettings.NumberOfItems)
               End If
               ' Before any page change the key holds Nothing, which converts to page 0.
               dgFiles.CurrentPageIndex = ViewState("PageIndex")
               dgFiles.DataBind()

               If dgFiles.Items.Count = 0 Then
                   dgFiles.Visible = False
               End If

           Catch ex As Exception
               dgFiles.Visible = False
               Exceptions.ProcessModuleLoadException("Error loading What's New", Me, ex)
           End Try
       End Sub
       Public Function IconHtml(ByVal icon As String) As String
           ' The test is > 0, so "img/x.gif" becomes an image under the application path, while
           ' "/x.gif" or "pdf" falls through to the CSS class dmxicon-16-pdf.
           If icon.IndexOf("/") > 0 Then
               Try
                   Return String.Format("<img src=""{0}/{1}"" border=""0"" />", DotNetNuke.Common.Globals.ApplicationPath, icon)
               Catch ex As Exception
                   Return ex.Message
               End Try
           Else
               _addDMXCss = True
               Return String.Format("<div class=""dmxicon-16-{0}"" />", icon.ToLower)
           End If
       End Function
   End Class
