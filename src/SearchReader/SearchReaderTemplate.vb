' Implements ISearchReader, but ReadSearchResult throws NotImplementedException on every call. The
' declared PropertyChanged event is never raised.
Imports M4.DataAdapter
Imports M4.EmployModel


Namespace SearchReader


Public Class SearchReaderTemplate 
	Implements ISearchReader

	Public Sub ReadSearchResult(search As Search) Implements ISearchReader.ReadSearchResult
		Throw New NotImplementedException()
	End Sub

	Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
End Class


End Namespace
