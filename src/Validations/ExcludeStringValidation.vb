' Flags a field whose text equals a configured excluded string, ignoring case. Validate checks the
' value once and then re-checks it on every ValueChanged of the field. The ValidationResult is
' built once and reused, so each add and remove passes the same instance. If ExcludedString or
' Message is empty, Validate returns before checking or subscribing, and the validation stays
' inactive.
Imports M4.ApplicationModel
Imports M4.EmployModel
Imports System.ComponentModel
Imports System.Windows.Markup
Imports System.Xaml
Imports System.Runtime.Serialization

Namespace Validations
    <DataContract>
    Public Class ExcludeStringValidation
        Inherits FieldValidation

#Region "Serialized properties"

        <DataMember(EmitDefaultValue:=False)>
        <Browsable(True)>
        <Category("ExcludeStringValidation")>
        <Description("Message showed if field value is invalid. The tag [FieldName] will be replaced with AccessField.Header.")>
        Public Property Message As String
            Get
                Return _Message
            End Get
            Set(value As String)
                _Message = value
                RaisePropertyChanged("Message")
            End Set
        End Property
        Private _Message As String

        ''' <summary>
        ''' Compared against the whole value string, not searched for inside it.
        ''' </summary>
        <DataMember(EmitDefaultValue:=False)>
        <Browsable(True)>
        <Category("ExcludeStringValidation")>
        <Description("String to exclude. Validation fails, if value equals this string.")>
        Public Property ExcludedString As String
            Get
                Return _ExcludedString
            End Get
            Set(value As String)
                _ExcludedString = value
                RaisePropertyChanged("ExcludedString")
            End Set
        End Property
        Private _ExcludedString As String

        <DataMember(EmitDefaultValue:=False)>
        <Browsable(True)>
        <Category("ExcludeStringValidation")>
        <Description("Determines if record can be saved if field value is invalid. Set this to true, to disable saving on invalid field values.")>
        Public Property NoSaving As Boolean
            Get
                Return _NoSaving
            End Get
            Set(value As Boolean)
                _NoSaving = value
                RaisePropertyChanged("NoSaving")
            End Set
        End Property
        Private _NoSaving As Boolean


#End Region

        ''' <summary>
        ''' Nothing and "" both equal "" in Visual Basic, so leaving either property unset disables
        ''' the check.
        ''' </summary>
        Protected Overrides Sub Validate()
            If Me.ExcludedString = "" Then Return

            If Me.Message = "" Then Return

            ValidateField()

            AddHandler EmployField.FieldValue.ValueChanged, AddressOf OnValueChanged
        End Sub

        Private Sub OnValueChanged(ByVal field As EmployField, sender As Object)
            ' Determine if field value is valid
            ValidateField()
        End Sub

        ''' <summary>
        ''' The [FieldName] tag is replaced with the field header at the first call, and the cached
        ''' result keeps that text afterwards.
        ''' </summary>
        Private Function GetResult() As ValidationResult
            If _result Is Nothing Then
                Dim resultMessage As String
                If Me.Message = "" Then
                    resultMessage = "String is invalid."
                Else
                    resultMessage = Me.Message.Replace("[FieldName]", EmployField.AccessField.Header)
                End If

                ' Labelled with the field's header and carries NoSaving as it was when the result
                ' was first built.
                _result = New ValidationResult(EmployField.AccessField.Header, resultMessage) With {.NoSaving = NoSaving}
            End If

            Return _result
        End Function

        Private _result As ValidationResult

        ''' <summary>
        ''' Both sides are upper-cased, so with ExcludedString "none" a value of "None" or "NONE"
        ''' matches and gets the result. A value of "nones" does not match, and any earlier result
        ''' is removed.
        ''' </summary>
        Private Sub ValidateField()
            If EmployField.FieldValue.ValueString.ToUpper = Me.ExcludedString.ToUpper Then
                EmployField.AddResult(GetResult())
            Else
                EmployField.RemoveResult(GetResult())
            End If
        End Sub
    End Class
End Namespace
