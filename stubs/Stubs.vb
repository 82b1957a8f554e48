' Stand-ins for the host site (DotNetNuke) and the DMX document module: the members What's New uses.
Namespace Global.DotNetNuke
	Namespace Services.Exceptions
		Public Module Exceptions
			''' <summary>
			''' Here the message is only written into the control as literal text, while
			''' DotNetNuke's version also logs the exception.
			''' </summary>
			Sub ProcessModuleLoadException(ctl As Control, ex As Exception)
				ProcessModuleLoadException(ex.Message, ctl, ex)
			End Sub

			Sub ProcessModuleLoadException(msg As String, ctl As Control, ex As Exception)
				ctl.Controls.Add(New LiteralControl(msg))
			End Sub
		End Module
	End Namespace

	Namespace Common
		Public Module Globals
			Function ApplicationPath() As String
				Return HttpContext.Current.Request.ApplicationPath.TrimEnd("/"c)
			End Function
		End Module
	End Namespace
End Namespace

Namespace Global.Welnovel.DNN.Modules.DMX
	Namespace Controls
		' What DotNetNuke hands on is an anonymous visitor of portal 0; the settings that a site
		' keeps per module come from the query string.
		Public Class PortalModuleBase
			Inherits UserControl
			Public PortalId As Integer, UserId As Integer = -1
			Public UserInfo = New With {.IsSuperUser = False}, PortalSettings = New With {.AdministratorId = 1}
			Private Params = Context.Request.Params
			Public Query = New With {.EntryId = Val(Params("EntryId"))}
			Public AddonSettings = New With {.CategoryId = Val(If(Params("CategoryId"), -1)),
				.RowFilter = Params("RowFilter") & "", .NumberOfItems = Val(If(Params("NumberOfItems"), 10))}
		End Class
	End Namespace

	Namespace Common
		Public Module Globals
			Function GetAString(value As Object) As String
				Return value & ""
			End Function

			Function ConvertDataReaderToDataTable(reader As IDataReader, maxRows As Integer) As DataTable
				Dim table As New DataTable
				table.Load(reader)
				For i = table.Rows.Count - 1 To maxRows Step -1
					table.Rows.RemoveAt(i)
				Next
				Return table
			End Function
		End Module
	End Namespace

	Namespace Data
		Public Class DataProvider
			Shared Function Instance() As DataProvider
				Return New DataProvider
			End Function

			' Its filter comes with " AND " before it.
			Function GetEntriesByPortal(portalId As Integer, ParamArray args() As Object) As IDataReader
				Return Entries("PortalId=" & portalId, Mid(args(10), 6), args(11))
			End Function

			Function GetEntriesByPortalAndCategory(portalId As Integer, categoryId As Integer, ParamArray args() As Object) As IDataReader
				Return Entries("PortalId=" & portalId & " AND CategoryId=" & categoryId, args(10), args(11))
			End Function

			Private Function Entries(where As String, filter As String, sort As String) As IDataReader
				Dim data As New DataSet
				data.ReadXml(HttpContext.Current.Server.MapPath("~/stubs/Entries.xml"))
				If filter <> "" Then where &= " AND " & filter
				Return New DataView(data.Tables(0), where, sort, DataViewRowState.CurrentRows).ToTable().CreateDataReader()
			End Function
		End Class
	End Namespace

	Namespace UI
		Public Module Utilities
			Sub AddModuleCss(page As Page)
				page.Header.Controls.Add(New LiteralControl("<link rel=""stylesheet"" href=""" & page.ResolveUrl("~/DesktopModules/Welnovel/DMX/module.css") & """ />"))
			End Sub
		End Module
	End Namespace
End Namespace
