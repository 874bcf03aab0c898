' Implements IExportAdapter with overloads for a DataTable, a DataSet and a Search. Each one
' throws NotImplementedException when called.
Imports System.Data
Imports M4.ExportAdapter
Imports M4.EmployModel


Namespace ExportAdapter


Public Class ExportAdapterTemplate 
	Implements IExportAdapter

	Public Sub Export(dataTable As DataTable) Implements IExportAdapter.Export
		Throw New NotImplementedException()
	End Sub

	Public Sub Export(dataSet As DataSet) Implements IExportAdapter.Export
		Throw New NotImplementedException()
	End Sub

	Public Sub Export(search As Search) Implements IExportAdapter.Export
		Throw New NotImplementedException()
	End Sub
End Class

End Namespace
