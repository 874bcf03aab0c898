' Enforces that two fields of one record are either both filled or both empty, attaching a message
' to whichever field is empty when exactly one has a value. Validate looks up both fields by key
' in EmployRow, checks them once, then subscribes to each field's ValueChanged so every later edit
' re-runs the same check. The two ValidationResult objects are built on first use and cached, so
' each add and remove on a field passes the same instance. Validate must run before the change
' handlers or result getters, since those rely on field1 and field2 being set.
Imports M4.ApplicationModel
Imports M4.EmployModel
Imports System.ComponentModel
Imports System.Windows.Markup
Imports System.Xaml
Imports System.Runtime.Serialization

Namespace Validations
    Public Class BothOrNoneIsNullValidation
        Inherits NodeValidation

        ''' <summary>
        ''' Looked up from Field1Key and Field2Key in Validate and Nothing until then; every later
        ''' method dereferences them.
        ''' </summary>
        Private field1 As EmployField
        Private field2 As EmployField

        ''' <summary>
        ''' A Nothing or empty message equals "" in Visual Basic string comparison, so that field
        ''' never receives a result. The text is read only when the result is first built, so later
        ''' edits to the message do not reach the cached result.
        ''' </summary>
        <DataMember(EmitDefaultValue:=False)>
        <Browsable(True)>
        <Category("BothOrNoneIsNullValidation")>
        <Description("Message showed for field 1 if validation failed. The tag [Field1Name] will be replaced with Fields[Field1Key].Header. The tag [Field2Name] will be replaced with Fields[Field2Key].Header.")>
        Public Property MessageField1 As String
            Get
                Return _MessageField1
            End Get
            Set(value As String)
                _MessageField1 = value
                RaisePropertyChanged("MessageField1")
            End Set
        End Property
        Private _MessageField1 As String

        <DataMember(EmitDefaultValue:=False)>
        <Browsable(True)>
        <Category("BothOrNoneIsNullValidation")>
        <Description("Message showed for field 2 if validation failed. The tag [Field1Name] will be replaced with Fields[Field1Key].Header. The tag [Field2Name] will be replaced with Fields[Field2Key].Header.")>
        Public Property MessageField2 As String
            Get
                Return _MessageField2
            End Get
            Set(value As String)
                _MessageField2 = value
                RaisePropertyChanged("MessageField2")
            End Set
        End Property
        Private _MessageField2 As String

        <DataMember(EmitDefaultValue:=False)>
        <Browsable(True)>
        <Category("BothOrNoneIsNullValidation")>
        <Description("AccessKey for field 1.")>
        Public Property Field1Key As String
            Get
                Return _Field1Key
            End Get
            Set(value As String)
                _Field1Key = value
                RaisePropertyChanged("Field1Key")
            End Set
        End Property
        Private _Field1Key As String

        <DataMember(EmitDefaultValue:=False)>
        <Browsable(True)>
        <Category("BothOrNoneIsNullValidation")>
        <Description("AccessKey for field 2.")>
        Public Property Field2Key As String
            Get
                Return _Field2Key
            End Get
            Set(value As String)
                _Field2Key = value
                RaisePropertyChanged("Field2Key")
            End Set
        End Property
        Private _Field2Key As String

        ''' <summary>
        ''' Copied onto each cached result at the moment it is first built.
        ''' </summary>
        <DataMember(EmitDefaultValue:=False)>
        <Browsable(True)>
        <Category("BothOrNoneIsNullValidation")>
        <Description("Determines if record can be saved if validation failed. Set this to true, to disable saving.")>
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

        ''' <summary>
        ''' An empty or Nothing key throws before any lookup. ValidateFields runs once before the
        ''' handlers are attached, so current values are checked without waiting for an edit.
        ''' </summary>
        Protected Overrides Sub Validate()
            If Field1Key = "" Then
                Throw New Exception("BothOrNoneIsNullValidation.Validate: Field1Key is not defined.")
            End If

            If Field2Key = "" Then
                Throw New Exception("BothOrNoneIsNullValidation.Validate: Field2Key is not defined.")
            End If

            field1 = EmployRow.Fields(Field1Key)

            If field1 Is Nothing Then
                Throw New Exception("BothOrNoneIsNullValidation.Validate: Field with key 'Field1Key' has not been found.")
            End If

            field2 = EmployRow.Fields(Field2Key)

            If field2 Is Nothing Then
                Throw New Exception("BothOrNoneIsNullValidation.Validate: Field with key 'Field2Key' has not been found.")
            End If

            ' Determine if field values are valid
            ValidateFields()

            ' Register to events

            AddHandler field1.FieldValue.ValueChanged, AddressOf OnValueChanged
            AddHandler field2.FieldValue.ValueChanged, AddressOf OnValueChanged
        End Sub

        ''' <summary>
        ''' Raised by changes to either field, so each edit re-evaluates the pair as a whole, not
        ''' only the field that changed.
        ''' </summary>
        Private Sub OnValueChanged(ByVal field As EmployField, sender As Object)
            ' Determine if field values are valid
            ValidateFields()
        End Sub

        ''' <summary>
        ''' Tags are replaced using the headers current at the first call; the same object is
        ''' returned on every later call.
        ''' </summary>
        Private Function GetResultField1() As ValidationResult
            If _resultField1 Is Nothing Then
                _resultField1 = GetResult(MessageField1)
            End If

            Return _resultField1
        End Function

        Private Function GetResultField2() As ValidationResult
            If _resultField2 Is Nothing Then
                _resultField2 = GetResult(MessageField2)
            End If

            Return _resultField2
        End Function

        Private _resultField1 As ValidationResult
        Private _resultField2 As ValidationResult

        ''' <summary>
        ''' Callers reach this only after checking that the message is not empty, so message is not
        ''' Nothing here. The result is labelled with the record's header, not a field's.
        ''' </summary>
        Private Function GetResult(ByVal message As String) As ValidationResult
            message = message.Replace("[Field1Name]", field1.AccessField.Header)
            message = message.Replace("[Field2Name]", field2.AccessField.Header)

            Return New ValidationResult(EmployRow.Header, message) With {.NoSaving = NoSaving}
        End Function

        ' Add results if a is null XOR b is null.
        Private Sub ValidateFields()
            ' Example: field1 has a value and field2 is empty, so the flags differ; field1's
            ' result is removed and field2 gets the result built from MessageField2. If both are
            ' filled or both empty, both results are removed instead.
            If field1.FieldValue.HasValue = field2.FieldValue.HasValue Then
                RemoveResults()
            Else
                ' Only the field lacking a value carries the message; the filled field has any
                ' earlier result cleared, which covers a field that was just filled in.
                If field1.FieldValue.HasValue Then
                    If MessageField1 <> "" Then
                        field1.RemoveResult(GetResultField1())
                    End If
                Else
                    If MessageField1 <> "" Then
                        field1.AddResult(GetResultField1())
                    End If
                End If

                If field2.FieldValue.HasValue Then
                    If MessageField2 <> "" Then
                        field2.RemoveResult(GetResultField2())
                    End If
                Else
                    If MessageField2 <> "" Then
                        field2.AddResult(GetResultField2())
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' The guards match those in ValidateFields, so a result is only built when its message is
        ''' set.
        ''' </summary>
        Private Sub RemoveResults()
            If MessageField1 <> "" Then
                field1.RemoveResult(GetResultField1())
            End If

            If MessageField2 <> "" Then
                field2.RemoveResult(GetResultField2())
            End If
        End Sub
    End Class
End Namespace
