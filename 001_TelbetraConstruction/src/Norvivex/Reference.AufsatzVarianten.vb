' Defines four serializable data classes, AufsatzVarianteAC, AufsatzVarianteB, AufsatzVarianteF
' and AufsatzVarianteK, that carry flat sets of Double and String values under the
' DataContractSerializer contract names and namespace given in their attributes. No class
' references another and none holds static or shared state, so each instance only stores its own
' fields. Values enter through the property setters, both from calling code and from the
' serializer during deserialization. Every setter stores a value only when it differs from the
' current one and then raises PropertyChanged with the property's name. XML members that match no
' DataMember are kept in ExtensionData, so they are written back when the object is serialized
' again.
Option Strict On
Option Explicit On

Imports Telbetra.Construction
Imports System.Runtime.Serialization

Namespace Global.Norvivex
    
    ''' <summary>
    ''' Holds 17 members under the contract name AufsatzVarianteAC: fifteen Double values and the
    ''' two strings Art and Konst. No DataMember sets Name or Order, so the serializer writes
    ''' elements named exactly as the properties, in ordinal alphabetical order; that is why AK
    ''' precedes Art, since uppercase K (0x4B) sorts before lowercase r (0x72). Renaming a property
    ''' renames its XML element and can move its position, and the peer's contract must match both.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="AufsatzVarianteAC", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.Konfiguraion"),  _
     System.SerializableAttribute()>  _
    Public Class AufsatzVarianteAC
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Receives XML members the DataContractSerializer read that match no DataMember here.
        ''' NonSerialized keeps it out of the [Serializable] formatter path, so copying an instance
        ''' through a binary formatter drops these members, while a DataContractSerializer round
        ''' trip keeps them.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField matters for the [Serializable] formatter path: a stream without this field
        ''' leaves it at 0.0 instead of failing. The DataContractSerializer behaves the same when no
        ''' A element arrives, because the DataMember is not marked IsRequired and the setter is
        ''' simply never called.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AEField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AKField As Double
        
        ''' <summary>
        ''' Starts as Nothing, not as a string, when never set or absent from incoming data, so code
        ''' that reads Art must allow for Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ArtField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private GField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private HField As Double
        
        ''' <summary>
        ''' Like ArtField, stays Nothing unless a Konst element is received or the setter is called.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private KonstField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private OEField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private UEField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ZField As Double
        
        ''' <summary>
        ''' Exists in AufsatzVarianteAC only; among the four classes no other has a Z2 member.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Z2Field As Double
        
        ''' <summary>
        ''' The serializer fills this during deserialization and reads it when serializing.
        ''' Assigning Nothing discards the retained unknown members, and copying another instance's
        ''' value into it makes this object emit that instance's unknown members. Unlike the data
        ''' properties, setting it raises no PropertyChanged.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' EmitDefaultValue is left at its default, so A is written even when it holds 0.0; the
        ''' receiver cannot tell an unset value from an explicit zero.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property A() As Double
            Get
                Return Me.AField
            End Get
            Set
                ' Double.Equals decides the change test. It treats NaN as equal to NaN, so storing
                ' NaN twice raises one event, and it treats 0.0 and -0.0 as equal, so assigning
                ' -0.0 over a stored 0.0 keeps 0.0 and raises nothing.
                If (Me.AField.Equals(value) <> true) Then
                    Me.AField = value
                    ' Runs after the field is updated, so a handler that reads A sees the new
                    ' value. The literal must match the property name exactly; renaming A without
                    ' changing it leaves listeners waiting for a name that is never raised.
                    Me.RaisePropertyChanged("A")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property AE() As Double
            Get
                Return Me.AEField
            End Get
            Set
                ' Same test as A: setting AE to 2.5 twice stores and notifies on the first call
                ' only, and the second call does nothing.
                If (Me.AEField.Equals(value) <> true) Then
                    Me.AEField = value
                    Me.RaisePropertyChanged("AE")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property AK() As Double
            Get
                Return Me.AKField
            End Get
            Set
                If (Me.AKField.Equals(value) <> true) Then
                    Me.AKField = value
                    Me.RaisePropertyChanged("AK")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Art compares strings by reference, not by content, unlike the Double properties.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Art() As String
            Get
                Return Me.ArtField
            End Get
            Set
                ' An instance with the same characters but built at runtime, for example through
                ' String.Concat, is a different reference, so it is stored and PropertyChanged is
                ' raised although the text is unchanged. Nothing over Nothing raises nothing.
                If (Object.ReferenceEquals(Me.ArtField, value) <> true) Then
                    Me.ArtField = value
                    Me.RaisePropertyChanged("Art")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property B() As Double
            Get
                Return Me.BField
            End Get
            Set
                If (Me.BField.Equals(value) <> true) Then
                    Me.BField = value
                    Me.RaisePropertyChanged("B")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property C() As Double
            Get
                Return Me.CField
            End Get
            Set
                If (Me.CField.Equals(value) <> true) Then
                    Me.CField = value
                    Me.RaisePropertyChanged("C")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property D() As Double
            Get
                Return Me.DField
            End Get
            Set
                If (Me.DField.Equals(value) <> true) Then
                    Me.DField = value
                    Me.RaisePropertyChanged("D")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property E() As Double
            Get
                Return Me.EField
            End Get
            Set
                If (Me.EField.Equals(value) <> true) Then
                    Me.EField = value
                    Me.RaisePropertyChanged("E")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property F() As Double
            Get
                Return Me.FField
            End Get
            Set
                If (Me.FField.Equals(value) <> true) Then
                    Me.FField = value
                    Me.RaisePropertyChanged("F")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property G() As Double
            Get
                Return Me.GField
            End Get
            Set
                If (Me.GField.Equals(value) <> true) Then
                    Me.GField = value
                    Me.RaisePropertyChanged("G")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property H() As Double
            Get
                Return Me.HField
            End Get
            Set
                If (Me.HField.Equals(value) <> true) Then
                    Me.HField = value
                    Me.RaisePropertyChanged("H")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Konst uses the same reference test as Art: switching between equal-text instances
        ''' notifies, and any switch between Nothing and a string notifies.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Konst() As String
            Get
                Return Me.KonstField
            End Get
            Set
                ' Because the test is by reference, listeners may receive Konst notifications for
                ' writes that leave the visible text the same; only an assignment of the identical
                ' instance is skipped.
                If (Object.ReferenceEquals(Me.KonstField, value) <> true) Then
                    Me.KonstField = value
                    Me.RaisePropertyChanged("Konst")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property OE() As Double
            Get
                Return Me.OEField
            End Get
            Set
                If (Me.OEField.Equals(value) <> true) Then
                    Me.OEField = value
                    Me.RaisePropertyChanged("OE")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property P() As Double
            Get
                Return Me.PField
            End Get
            Set
                If (Me.PField.Equals(value) <> true) Then
                    Me.PField = value
                    Me.RaisePropertyChanged("P")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property UE() As Double
            Get
                Return Me.UEField
            End Get
            Set
                If (Me.UEField.Equals(value) <> true) Then
                    Me.UEField = value
                    Me.RaisePropertyChanged("UE")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Z and Z2 end the ordinal order, since Z is a prefix of Z2; Z2 is therefore the last
        ''' element this class writes.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Z() As Double
            Get
                Return Me.ZField
            End Get
            Set
                If (Me.ZField.Equals(value) <> true) Then
                    Me.ZField = value
                    Me.RaisePropertyChanged("Z")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Z2() As Double
            Get
                Return Me.Z2Field
            End Get
            Set
                ' As with the other Double members, assigning a value that only differs in the
                ' sign of zero counts as no change for Z2.
                If (Me.Z2Field.Equals(value) <> true) Then
                    Me.Z2Field = value
                    Me.RaisePropertyChanged("Z2")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' VB creates a hidden PropertyChangedEvent backing field for this event, which
        ''' RaisePropertyChanged reads directly. Handlers run synchronously on the thread that calls
        ''' the setter.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Called by every data setter of this class, always after the field is assigned. An
        ''' exception thrown by a handler leaves the setter, but the new value remains stored. Being
        ''' Protected, it lets a derived class raise notifications for its own members.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Copying the delegate into a local first means a handler removed on another thread
            ' between the check and the call cannot make the invocation fail with a
            ' NullReferenceException.
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' Objects the DataContractSerializer creates have no subscribers while their setters
            ' run during deserialization, so those writes reach this check and raise nothing, and
            ' no event arguments are allocated.
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Holds 23 members under the contract name AufsatzVarianteB: the members of AufsatzVarianteAC
    ''' except Z2, plus the Doubles I, J, K, L, M, N and O. Ordinal ordering puts Konst after K,
    ''' whose name is its prefix, and before L, and puts O right before OE; the fields follow that
    ''' same order.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="AufsatzVarianteB", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.Konfiguraion"),  _
     System.SerializableAttribute()>  _
    Public Class AufsatzVarianteB
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Keeps unknown XML members for a DataContractSerializer round trip; NonSerialized leaves
        ''' them out when a [Serializable] formatter copies the object.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' A stream or XML document that lacks A leaves this at 0.0, the same for every optional
        ''' Double field in this class.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AEField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AKField As Double
        
        ''' <summary>
        ''' Stays Nothing until an Art element arrives or the setter runs.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ArtField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private GField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private HField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private JField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private KField As Double
        
        ''' <summary>
        ''' Nothing until assigned, like ArtField; its position between KField and LField mirrors
        ''' the ordinal element order.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private KonstField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private MField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private OField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private OEField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private UEField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ZField As Double
        
        ''' <summary>
        ''' Read by the serializer when writing and filled by it when reading; assigning Nothing
        ''' drops every unknown member it retained, and this setter notifies no one.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Getter returns the field directly; the setter pattern is the same as in
        ''' AufsatzVarianteAC, with Double.Equals deciding whether anything changes.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property A() As Double
            Get
                Return Me.AField
            End Get
            Set
                ' Because Double.Equals counts NaN equal to NaN, a stored NaN overwritten by NaN
                ' produces no event, even though NaN = NaN with the = operator is False.
                If (Me.AField.Equals(value) <> true) Then
                    Me.AField = value
                    Me.RaisePropertyChanged("A")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property AE() As Double
            Get
                Return Me.AEField
            End Get
            Set
                If (Me.AEField.Equals(value) <> true) Then
                    Me.AEField = value
                    Me.RaisePropertyChanged("AE")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property AK() As Double
            Get
                Return Me.AKField
            End Get
            Set
                If (Me.AKField.Equals(value) <> true) Then
                    Me.AKField = value
                    Me.RaisePropertyChanged("AK")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Art() As String
            Get
                Return Me.ArtField
            End Get
            Set
                ' Reference comparison: two separately built strings with equal text count as a
                ' change here.
                If (Object.ReferenceEquals(Me.ArtField, value) <> true) Then
                    Me.ArtField = value
                    Me.RaisePropertyChanged("Art")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property B() As Double
            Get
                Return Me.BField
            End Get
            Set
                If (Me.BField.Equals(value) <> true) Then
                    Me.BField = value
                    Me.RaisePropertyChanged("B")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property C() As Double
            Get
                Return Me.CField
            End Get
            Set
                If (Me.CField.Equals(value) <> true) Then
                    Me.CField = value
                    Me.RaisePropertyChanged("C")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property D() As Double
            Get
                Return Me.DField
            End Get
            Set
                If (Me.DField.Equals(value) <> true) Then
                    Me.DField = value
                    Me.RaisePropertyChanged("D")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property E() As Double
            Get
                Return Me.EField
            End Get
            Set
                If (Me.EField.Equals(value) <> true) Then
                    Me.EField = value
                    Me.RaisePropertyChanged("E")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property F() As Double
            Get
                Return Me.FField
            End Get
            Set
                If (Me.FField.Equals(value) <> true) Then
                    Me.FField = value
                    Me.RaisePropertyChanged("F")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property G() As Double
            Get
                Return Me.GField
            End Get
            Set
                If (Me.GField.Equals(value) <> true) Then
                    Me.GField = value
                    Me.RaisePropertyChanged("G")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property H() As Double
            Get
                Return Me.HField
            End Get
            Set
                If (Me.HField.Equals(value) <> true) Then
                    Me.HField = value
                    Me.RaisePropertyChanged("H")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property I() As Double
            Get
                Return Me.IField
            End Get
            Set
                If (Me.IField.Equals(value) <> true) Then
                    Me.IField = value
                    Me.RaisePropertyChanged("I")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property J() As Double
            Get
                Return Me.JField
            End Get
            Set
                If (Me.JField.Equals(value) <> true) Then
                    Me.JField = value
                    Me.RaisePropertyChanged("J")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' K and Konst are separate members; K is a Double tested with Double.Equals, Konst a
        ''' String tested by reference.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property K() As Double
            Get
                Return Me.KField
            End Get
            Set
                If (Me.KField.Equals(value) <> true) Then
                    Me.KField = value
                    Me.RaisePropertyChanged("K")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Konst() As String
            Get
                Return Me.KonstField
            End Get
            Set
                ' An assignment of the same string instance that Konst already holds is skipped;
                ' anything else, including equal text in a new instance, is stored and announced.
                If (Object.ReferenceEquals(Me.KonstField, value) <> true) Then
                    Me.KonstField = value
                    Me.RaisePropertyChanged("Konst")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property L() As Double
            Get
                Return Me.LField
            End Get
            Set
                If (Me.LField.Equals(value) <> true) Then
                    Me.LField = value
                    Me.RaisePropertyChanged("L")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property M() As Double
            Get
                Return Me.MField
            End Get
            Set
                If (Me.MField.Equals(value) <> true) Then
                    Me.MField = value
                    Me.RaisePropertyChanged("M")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property N() As Double
            Get
                Return Me.NField
            End Get
            Set
                If (Me.NField.Equals(value) <> true) Then
                    Me.NField = value
                    Me.RaisePropertyChanged("N")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' O sorts before OE because O is its prefix, so its element is written first.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property O() As Double
            Get
                Return Me.OField
            End Get
            Set
                If (Me.OField.Equals(value) <> true) Then
                    Me.OField = value
                    Me.RaisePropertyChanged("O")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property OE() As Double
            Get
                Return Me.OEField
            End Get
            Set
                If (Me.OEField.Equals(value) <> true) Then
                    Me.OEField = value
                    Me.RaisePropertyChanged("OE")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property P() As Double
            Get
                Return Me.PField
            End Get
            Set
                If (Me.PField.Equals(value) <> true) Then
                    Me.PField = value
                    Me.RaisePropertyChanged("P")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property UE() As Double
            Get
                Return Me.UEField
            End Get
            Set
                If (Me.UEField.Equals(value) <> true) Then
                    Me.UEField = value
                    Me.RaisePropertyChanged("UE")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Z() As Double
            Get
                Return Me.ZField
            End Get
            Set
                ' Z is the last member written for AufsatzVarianteB, since nothing here sorts
                ' after it.
                If (Me.ZField.Equals(value) <> true) Then
                    Me.ZField = value
                    Me.RaisePropertyChanged("Z")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Backing field PropertyChangedEvent is generated by VB and is what RaisePropertyChanged
        ''' copies.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Every data setter of AufsatzVarianteB calls this after storing its new value, so
        ''' listeners always observe the updated state.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Taking the delegate once keeps the check and the call on the same instance, even if
            ' subscriptions change concurrently.
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' No event arguments are created when nobody listens, which is the normal case during
            ' deserialization.
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Holds 12 members under the contract name AufsatzVarianteF: eleven Doubles and the single
    ''' string Art, with no Konst. It has neither AE nor AK and adds HS and Y; ordinal order places
    ''' HS right after H, its prefix, and Y before Z.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="AufsatzVarianteF", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.Konfiguraion"),  _
     System.SerializableAttribute()>  _
    Public Class AufsatzVarianteF
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Retains unknown members only through the DataContractSerializer; for example, an
        ''' incoming Konst element matches nothing here and is kept here to be written out again.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Defaults to 0.0 when absent from the incoming data, on both the [Serializable] path and
        ''' the data contract path.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AField As Double
        
        ''' <summary>
        ''' The only String field in this class, Nothing until set.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ArtField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private GField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private HField As Double
        
        ''' <summary>
        ''' Like the other optional fields, HS stays 0.0 when a document without an HS element is
        ''' read.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private HSField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private YField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ZField As Double
        
        ''' <summary>
        ''' Serializer-managed store for unknown members; setting it does not raise PropertyChanged.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same change test as the other classes: Double.Equals, so NaN over NaN and -0.0 over 0.0
        ''' are both treated as no change.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property A() As Double
            Get
                Return Me.AField
            End Get
            Set
                If (Me.AField.Equals(value) <> true) Then
                    Me.AField = value
                    Me.RaisePropertyChanged("A")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Art() As String
            Get
                Return Me.ArtField
            End Get
            Set
                ' Reference test: an Art string with the same text but a different instance is
                ' stored and announced.
                If (Object.ReferenceEquals(Me.ArtField, value) <> true) Then
                    Me.ArtField = value
                    Me.RaisePropertyChanged("Art")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property B() As Double
            Get
                Return Me.BField
            End Get
            Set
                If (Me.BField.Equals(value) <> true) Then
                    Me.BField = value
                    Me.RaisePropertyChanged("B")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property C() As Double
            Get
                Return Me.CField
            End Get
            Set
                If (Me.CField.Equals(value) <> true) Then
                    Me.CField = value
                    Me.RaisePropertyChanged("C")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property D() As Double
            Get
                Return Me.DField
            End Get
            Set
                If (Me.DField.Equals(value) <> true) Then
                    Me.DField = value
                    Me.RaisePropertyChanged("D")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property E() As Double
            Get
                Return Me.EField
            End Get
            Set
                If (Me.EField.Equals(value) <> true) Then
                    Me.EField = value
                    Me.RaisePropertyChanged("E")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property F() As Double
            Get
                Return Me.FField
            End Get
            Set
                If (Me.FField.Equals(value) <> true) Then
                    Me.FField = value
                    Me.RaisePropertyChanged("F")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property G() As Double
            Get
                Return Me.GField
            End Get
            Set
                If (Me.GField.Equals(value) <> true) Then
                    Me.GField = value
                    Me.RaisePropertyChanged("G")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property H() As Double
            Get
                Return Me.HField
            End Get
            Set
                If (Me.HField.Equals(value) <> true) Then
                    Me.HField = value
                    Me.RaisePropertyChanged("H")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Setting HS to 1.0 when it already holds 1.0 does nothing; setting it to 1.5 stores 1.5
        ''' and raises PropertyChanged with the name HS.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property HS() As Double
            Get
                Return Me.HSField
            End Get
            Set
                If (Me.HSField.Equals(value) <> true) Then
                    Me.HSField = value
                    Me.RaisePropertyChanged("HS")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Y sorts after H and HS and before Z, so its element is the second to last written.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Y() As Double
            Get
                Return Me.YField
            End Get
            Set
                If (Me.YField.Equals(value) <> true) Then
                    Me.YField = value
                    Me.RaisePropertyChanged("Y")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Z() As Double
            Get
                Return Me.ZField
            End Get
            Set
                If (Me.ZField.Equals(value) <> true) Then
                    Me.ZField = value
                    Me.RaisePropertyChanged("Z")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Handlers are invoked synchronously from within the setter that made the change.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' The single notification path for this class; every data setter reaches it only after a
        ''' real change.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' The local copy guards the Nothing check against a handler being removed on another
            ' thread before the call.
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Holds 12 members under the contract name AufsatzVarianteK, all Doubles, so every setter here
    ''' uses Double.Equals and none uses the reference test. It shares A, AE, AK and B through H
    ''' with AufsatzVarianteAC and adds X, which sorts between H and Z.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="AufsatzVarianteK", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.Konfiguraion"),  _
     System.SerializableAttribute()>  _
    Public Class AufsatzVarianteK
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Keeps members such as Art or Konst when they appear in incoming XML, since this class
        ''' has no String property to receive them.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Stays 0.0 when A is missing from incoming data.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AEField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AKField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private GField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private HField As Double
        
        ''' <summary>
        ''' X exists only in this class; reading an AufsatzVarianteK document as one of the other
        ''' three classes would send X to their ExtensionData.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private XField As Double
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ZField As Double
        
        ''' <summary>
        ''' Written and read by the serializer; unlike the data properties, assigning it raises no
        ''' notification.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Uses the same pattern as the other classes: return the field, and store and notify only
        ''' when Double.Equals reports a difference.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property A() As Double
            Get
                Return Me.AField
            End Get
            Set
                ' For example, setting A to 3.0 over a stored 3.0 is skipped, while 3.0 over 2.0
                ' stores 3.0 and raises PropertyChanged with the name A.
                If (Me.AField.Equals(value) <> true) Then
                    Me.AField = value
                    Me.RaisePropertyChanged("A")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property AE() As Double
            Get
                Return Me.AEField
            End Get
            Set
                If (Me.AEField.Equals(value) <> true) Then
                    Me.AEField = value
                    Me.RaisePropertyChanged("AE")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property AK() As Double
            Get
                Return Me.AKField
            End Get
            Set
                If (Me.AKField.Equals(value) <> true) Then
                    Me.AKField = value
                    Me.RaisePropertyChanged("AK")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property B() As Double
            Get
                Return Me.BField
            End Get
            Set
                If (Me.BField.Equals(value) <> true) Then
                    Me.BField = value
                    Me.RaisePropertyChanged("B")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property C() As Double
            Get
                Return Me.CField
            End Get
            Set
                If (Me.CField.Equals(value) <> true) Then
                    Me.CField = value
                    Me.RaisePropertyChanged("C")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property D() As Double
            Get
                Return Me.DField
            End Get
            Set
                If (Me.DField.Equals(value) <> true) Then
                    Me.DField = value
                    Me.RaisePropertyChanged("D")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property E() As Double
            Get
                Return Me.EField
            End Get
            Set
                If (Me.EField.Equals(value) <> true) Then
                    Me.EField = value
                    Me.RaisePropertyChanged("E")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property F() As Double
            Get
                Return Me.FField
            End Get
            Set
                If (Me.FField.Equals(value) <> true) Then
                    Me.FField = value
                    Me.RaisePropertyChanged("F")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property G() As Double
            Get
                Return Me.GField
            End Get
            Set
                If (Me.GField.Equals(value) <> true) Then
                    Me.GField = value
                    Me.RaisePropertyChanged("G")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property H() As Double
            Get
                Return Me.HField
            End Get
            Set
                If (Me.HField.Equals(value) <> true) Then
                    Me.HField = value
                    Me.RaisePropertyChanged("H")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property X() As Double
            Get
                Return Me.XField
            End Get
            Set
                ' X follows the same rule as the other members, so -0.0 written over 0.0 keeps 0.0
                ' and raises no event.
                If (Me.XField.Equals(value) <> true) Then
                    Me.XField = value
                    Me.RaisePropertyChanged("X")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Z() As Double
            Get
                Return Me.ZField
            End Get
            Set
                ' As the last member in ordinal order, Z is the final element written for
                ' AufsatzVarianteK.
                If (Me.ZField.Equals(value) <> true) Then
                    Me.ZField = value
                    Me.RaisePropertyChanged("Z")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' The hidden PropertyChangedEvent field behind this event is read directly by
        ''' RaisePropertyChanged.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' The single notification path for AufsatzVarianteK, reached only after a setter has
        ''' stored a changed value; a throwing handler ends the setter but leaves the value stored.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Copying the delegate before testing it keeps a concurrent unsubscribe from causing a
            ' NullReferenceException at the call.
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' No event arguments are created when there are no subscribers, as is the case for
            ' instances the serializer is still filling.
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
End Namespace
