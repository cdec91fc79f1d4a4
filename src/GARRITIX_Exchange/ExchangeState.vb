' Carries the outcome of one exchange as a data contract: a file name, a message, an error code
' and an error flag. Each setter stores a value only when it differs from the current one and then
' raises PropertyChanged with that property's name. Unknown elements met during data contract
' deserialization are kept in ExtensionData, so they can be written back out.
Option Strict On
Option Explicit On


Namespace GARRITIX_Exchange


    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.Runtime.Serialization.DataContractAttribute(Name:="ExchangeState", [Namespace]:="http://tempuri.org/"), _
     System.SerializableAttribute()> _
    Public Class ExchangeState
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Binary serialization skips this field; the data contract serializer reaches it through
        ''' ExtensionData instead.
        ''' </summary>
        <System.NonSerializedAttribute()> _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' OptionalField lets binary deserialization of a stream lacking this field succeed,
        ''' leaving it Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private FilenameField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private MessageField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private ErrorCodeField As String

        Private IsErrorExchangeField As Boolean

        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        ''' <summary>
        ''' With EmitDefaultValue False, a Nothing filename is left out of the serialized output.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False)> _
        Public Property Filename() As String
            Get
                Return Me.FilenameField
            End Get
            Set(ByVal value As String)
                ' Compares references, not text: an equal string held in a different instance
                ' still counts as a change and raises the event, while Nothing over Nothing does
                ' not.
                If (Object.ReferenceEquals(Me.FilenameField, value) <> True) Then
                    Me.FilenameField = value
                    Me.RaisePropertyChanged("Filename")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False)> _
        Public Property Message() As String
            Get
                Return Me.MessageField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.MessageField, value) <> True) Then
                    Me.MessageField = value
                    Me.RaisePropertyChanged("Message")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Members without an Order are written first, so Filename and Message precede ErrorCode
        ''' (2) and IsErrorExchange (3).
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=2)> _
        Public Property ErrorCode() As String
            Get
                Return Me.ErrorCodeField
            End Get
            Set(ByVal value As String)
                If (Object.ReferenceEquals(Me.ErrorCodeField, value) <> True) Then
                    Me.ErrorCodeField = value
                    Me.RaisePropertyChanged("ErrorCode")
                End If
            End Set
        End Property

        ''' <summary>
        ''' IsRequired makes deserialization fail when this element is absent, and False is still
        ''' written.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=True, Order:=3)> _
        Public Property IsErrorExchange() As Boolean
            Get
                Return Me.IsErrorExchangeField
            End Get
            Set(ByVal value As Boolean)
                ' Compares by value, so setting True twice raises the event once.
                If (Me.IsErrorExchangeField.Equals(value) <> True) Then
                    Me.IsErrorExchangeField = value
                    Me.RaisePropertyChanged("IsErrorExchange")
                End If
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' With no handlers attached, RaiseEvent does nothing.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

End Namespace
