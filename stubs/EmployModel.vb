' Stand-in for the host program (the M4 application): its record model, a row of keyed fields,
' and the validations that it attaches to them.
Imports System.ComponentModel

Namespace M4.EmployModel
    Public Class Search
    End Class

    Public Class AccessField
        Public Sub New(key As String, header As String)
            Me.Key = key
            Me.Header = header
        End Sub

        Public ReadOnly Property Key As String
        Public ReadOnly Property Header As String
    End Class

    Public Class FieldValue
        Private ReadOnly field As EmployField
        Private _Value As Object

        Public Sub New(field As EmployField)
            Me.field = field
        End Sub

        Public Event ValueChanged(field As EmployField, sender As Object)

        Public Property Value As Object
            Get
                Return _Value
            End Get
            Set(value As Object)
                If Equals(_Value, value) Then Return
                _Value = value
                RaiseEvent ValueChanged(field, Me)
            End Set
        End Property

        Public ReadOnly Property ValueString As String
            Get
                Return Convert.ToString(_Value)
            End Get
        End Property

        Public ReadOnly Property HasValue As Boolean
            Get
                Return ValueString <> ""
            End Get
        End Property
    End Class

    Public Class ValidationResult
        Public Sub New(header As String, message As String)
            Me.Header = header
            Me.Message = message
        End Sub

        Public ReadOnly Property Header As String
        Public ReadOnly Property Message As String
        Public Property NoSaving As Boolean
    End Class

    Public Class EmployField
        Public Sub New(accessField As AccessField)
            Me.AccessField = accessField
            FieldValue = New FieldValue(Me)
        End Sub

        Public ReadOnly Property AccessField As AccessField
        Public ReadOnly Property FieldValue As FieldValue
        Public ReadOnly Property ValidationResults As New List(Of ValidationResult)

        Public Sub AddResult(result As ValidationResult)
            If Not ValidationResults.Contains(result) Then ValidationResults.Add(result)
        End Sub

        Public Sub RemoveResult(result As ValidationResult)
            ValidationResults.Remove(result)
        End Sub
    End Class

    Public Class EmployRow
        Private ReadOnly keyedFields As New Dictionary(Of String, EmployField)

        Public Sub New(header As String, ParamArray fields As EmployField())
            Me.Header = header
            For Each field In fields
                keyedFields.Add(field.AccessField.Key, field)
            Next
        End Sub

        Public ReadOnly Property Header As String

        ''' <summary>The field with that access key; Nothing for an unknown key.</summary>
        Public ReadOnly Property Fields(key As String) As EmployField
            Get
                Dim field As EmployField = Nothing
                keyedFields.TryGetValue(key, field)
                Return field
            End Get
        End Property
    End Class

    ''' <summary>What the host's row and field validations share.</summary>
    Public MustInherit Class Validation
        Implements INotifyPropertyChanged

        Protected MustOverride Sub Validate()

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>A validation of a whole row; the host attaches it with Attach.</summary>
    Public MustInherit Class NodeValidation
        Inherits Validation

        Public Property EmployRow As EmployRow

        Public Sub Attach(row As EmployRow)
            EmployRow = row
            Validate()
        End Sub
    End Class

    ''' <summary>A validation of one field; the host attaches it with Attach.</summary>
    Public MustInherit Class FieldValidation
        Inherits Validation

        Public Property EmployField As EmployField

        Public Sub Attach(field As EmployField)
            EmployField = field
            Validate()
        End Sub
    End Class
End Namespace
