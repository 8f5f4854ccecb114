' Defines three serializable data shapes exchanged with a service through the data contract
' serializer: order and document details, four measurements with a side value, and a large set of
' integer coordinates with decimal limits. Each class keeps one private field per value and
' exposes it through a property marked as a data member, so the serializer reads and writes
' through these getters and setters. A setter stores a value and raises PropertyChanged only when
' it differs from the stored one, which lets bound views refresh. Elements the serializer cannot
' map are kept in ExtensionData and written back on the next send. The classes share no state and
' need no call order.
Imports Telbetra.Construction
Imports Telbetra.Framework.ApplicationServices
Imports Telbetra.Framework.Services.Tags
Imports Telbetra.Construction.Gateways
Imports System.ComponentModel


Namespace Global.Norvivex

#Region "DataContracts"

    ''' <summary>
    ''' The Name and Namespace given here fix the contract identity on the wire, so renaming the VB
    ''' class leaves the serialized form unchanged, while changing either string stops instances
    ''' from matching what the other side sends. Because DataContractAttribute is present, the data
    ''' contract serializer follows the DataMember markings and ignores the field list. Serializable
    ''' only matters to field-walking formatters. DebuggerStepThrough makes the debugger step over
    ''' every member of the class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Information", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.Konfiguraion"),  _
     Serializable()>  _
    Public Class Information
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Receives elements the serializer found but could not map to any member, for example one
        ''' added to the contract on the service side. NonSerialized keeps this field out of
        ''' field-based formatting, so only the data contract serializer carries these extra
        ''' elements.
        ''' </summary>
        <System.NonSerialized()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' OptionalField lets a field-based formatter accept a stream that lacks this field and
        ''' leave it at Nothing instead of failing. The data contract serializer also treats every
        ''' member here as optional because IsRequired is not set, so an absent element simply
        ''' leaves its field at the type default.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private bearbeiterField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private bemerkungField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private bestell_guidField As String

        ''' <summary>
        ''' Date is a structure and cannot be Nothing, so an absent datum element leaves
        ''' Date.MinValue here; callers cannot tell a missing date from that minimum value.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private datumField As Date

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private display_langField As String

        ''' <summary>
        ''' This guid and the ones below are kept as plain strings, so their format is not checked
        ''' anywhere in this class; any text, including an empty string, is stored as given.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private document_guidField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private document_urlField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private kommissionField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private kunden_nrField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private nameField As String

        ''' <summary>
        ''' Boolean fields default to False when their element is absent, so a missing flag reads
        ''' exactly like an explicit False.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private pdf_detail_glass_constructionField As Boolean

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private pdf_detail_inside_pictureField As Boolean

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private pdf_detail_outside_pictureField As Boolean

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private pdf_detail_zubehoerField As Boolean

        ''' <summary>
        ''' The picture fields come in guid and url pairs, one pair for picture and one for
        ''' picture_inside, each pair stored independently with no check that both are set.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private picture_guidField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private picture_inside_guidField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private picture_inside_urlField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private picture_urlField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private position_idField As String

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private qr_codeField As String

        ''' <summary>
        ''' Like the other string fields, token is stored and sent exactly as assigned, with no
        ''' trimming or validation in this class.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private tokenField As String

        '''<summary>
        '''Ruft Extensiondata ab bzw. legt diese fest.
        '''</summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                ' Returns whatever the serializer stored while reading, or Nothing for an instance
                ' built in code. ExtensionData carries no DataMember attribute, so it never
                ' becomes an element of its own; its contents are written back inline.
                Return Me.extensionDataField
            End Get
            Set(ByVal value As System.Runtime.Serialization.ExtensionDataObject)
                ' The serializer assigns this while reading and reads it while writing. Replacing
                ' or clearing it drops the unknown elements that would otherwise be echoed back to
                ' the service. No PropertyChanged event is raised for it.
                Me.extensionDataField = value
            End Set
        End Property

        '''<summary>
        '''Ruft Bearbeiter ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property bearbeiter() As String
            Get
                ' The serializer calls this getter when writing, so any logic added here also
                ' changes the outgoing data.
                Return Me.bearbeiterField
            End Get
            Set(ByVal value As String)
                ' ReferenceEquals compares string instances, not text. Assigning a new string with
                ' the same characters as the stored one still counts as a change and raises the
                ' event. Only assigning the very same instance, or Nothing over Nothing, is
                ' skipped.
                If (Object.ReferenceEquals(Me.bearbeiterField, value) <> True) Then
                    ' The field is written before the event is raised so that handlers reading
                    ' bearbeiter during the notification already see the new value.
                    Me.bearbeiterField = value
                    ' The literal must match the property name exactly, because binding code
                    ' matches on this string. Renaming the property without changing the literal
                    ' leaves observers listening for a name that is never raised.
                    Me.RaisePropertyChanged("bearbeiter")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Bemerkung ab bzw. legt diese fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property bemerkung() As String
            Get
                ' DataMember has no Name argument, so the element on the wire is named after the
                ' property itself; renaming bemerkung changes the contract.
                Return Me.bemerkungField
            End Get
            Set(ByVal value As String)
                ' Example: the stored text "A" was built by concatenation and a separate literal
                ' "A" is assigned. The two instances can differ, so the field is overwritten and
                ' bemerkung is reported as changed although the text is equal.
                If (Object.ReferenceEquals(Me.bemerkungField, value) <> True) Then
                    Me.bemerkungField = value
                    Me.RaisePropertyChanged("bemerkung")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Bestell_guid ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property bestell_guid() As String
            Get
                ' The data contract serializer writes members that have no Order in ordinal
                ' alphabetical order, so bestell_guid follows bemerkung on the wire whatever the
                ' declaration order in this class.
                Return Me.bestell_guidField
            End Get
            Set(ByVal value As String)
                ' Assigning Nothing when a value is stored counts as a change and notifies;
                ' assigning Nothing again afterwards does not.
                If (Object.ReferenceEquals(Me.bestell_guidField, value) <> True) Then
                    Me.bestell_guidField = value
                    Me.RaisePropertyChanged("bestell_guid")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Datum ab bzw. legt dieses fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property datum() As Date
            Get
                ' When writing, the stored Date is serialized with its Kind, so a Local, Utc or
                ' Unspecified value produces differently formatted text for the same ticks.
                Return Me.datumField
            End Get
            Set(ByVal value As Date)
                ' Date.Equals compares ticks only and ignores Kind. A Utc value assigned over a
                ' Local value with the same ticks therefore counts as equal: nothing is stored, no
                ' event fires, and the old Kind stays in the field.
                If (Me.datumField.Equals(value) <> True) Then
                    Me.datumField = value
                    Me.RaisePropertyChanged("datum")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Display_lang ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property display_lang() As String
            Get
                ' Any string is accepted here; nothing in this class restricts display_lang to a
                ' set of codes.
                Return Me.display_langField
            End Get
            Set(ByVal value As String)
                ' The same reference check applies, so setting display_lang repeatedly from one
                ' cached string instance raises the event only once.
                If (Object.ReferenceEquals(Me.display_langField, value) <> True) Then
                    Me.display_langField = value
                    Me.RaisePropertyChanged("display_lang")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Document_guid ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property document_guid() As String
            Get
                ' When reading, an element that arrives out of the expected alphabetical position
                ' is not matched to its member. It lands in ExtensionData and the member stays at
                ' its default, so the order on the wire matters for document_guid and its
                ' neighbours.
                Return Me.document_guidField
            End Get
            Set(ByVal value As String)
                ' Equal text held in different instances passes this check, so the setter may
                ' raise PropertyChanged for document_guid even when nothing visible changed.
                If (Object.ReferenceEquals(Me.document_guidField, value) <> True) Then
                    Me.document_guidField = value
                    Me.RaisePropertyChanged("document_guid")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Document_url ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property document_url() As String
            Get
                ' document_url is returned as stored; it is not parsed or checked as an address
                ' here.
                Return Me.document_urlField
            End Get
            Set(ByVal value As String)
                ' Only a different instance triggers the update, so code that reassigns the value
                ' it just read from this getter causes no notification.
                If (Object.ReferenceEquals(Me.document_urlField, value) <> True) Then
                    Me.document_urlField = value
                    Me.RaisePropertyChanged("document_url")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Kommission ab bzw. legt diese fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property kommission() As String
            Get
                ' Returns Nothing if the kommission element was absent when reading, because the
                ' field is never initialised.
                Return Me.kommissionField
            End Get
            Set(ByVal value As String)
                ' Nothing and an empty string are different references, so switching between them
                ' raises the event even though both may look blank on screen.
                If (Object.ReferenceEquals(Me.kommissionField, value) <> True) Then
                    Me.kommissionField = value
                    Me.RaisePropertyChanged("kommission")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Kunden_nr ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property kunden_nr() As String
            Get
                ' kunden_nr is kept as text, so leading zeros or letters survive unchanged;
                ' nothing converts it to a number.
                Return Me.kunden_nrField
            End Get
            Set(ByVal value As String)
                ' The check runs before any assignment, so a handler that sets kunden_nr to the
                ' value it was just given returns immediately and does not loop.
                If (Object.ReferenceEquals(Me.kunden_nrField, value) <> True) Then
                    Me.kunden_nrField = value
                    Me.RaisePropertyChanged("kunden_nr")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Name ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property name() As String
            Get
                ' Other code reaches this member as name; the lowercase spelling is also the
                ' element name on the wire.
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                ' With no PropertyChanged subscribers the setter still stores the value, and
                ' RaisePropertyChanged then does nothing.
                If (Object.ReferenceEquals(Me.nameField, value) <> True) Then
                    Me.nameField = value
                    Me.RaisePropertyChanged("name")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Pdf_detail_glass_construction ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property pdf_detail_glass_construction() As Boolean
            Get
                ' Reads False until a reader or caller sets it, because Boolean fields start at
                ' False.
                Return Me.pdf_detail_glass_constructionField
            End Get
            Set(ByVal value As Boolean)
                ' For Boolean, Equals is a plain value comparison, so only a real flip between
                ' True and False stores the value and notifies.
                If (Me.pdf_detail_glass_constructionField.Equals(value) <> True) Then
                    Me.pdf_detail_glass_constructionField = value
                    Me.RaisePropertyChanged("pdf_detail_glass_construction")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Pdf_detail_inside_picture ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property pdf_detail_inside_picture() As Boolean
            Get
                ' As with the other flags, an absent element leaves this at False instead of
                ' throwing.
                Return Me.pdf_detail_inside_pictureField
            End Get
            Set(ByVal value As Boolean)
                ' Setting True twice in a row raises the event only for the first call.
                If (Me.pdf_detail_inside_pictureField.Equals(value) <> True) Then
                    Me.pdf_detail_inside_pictureField = value
                    Me.RaisePropertyChanged("pdf_detail_inside_picture")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Pdf_detail_outside_picture ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property pdf_detail_outside_picture() As Boolean
            Get
                ' The outside picture flag is independent of the inside one; nothing here ties
                ' either flag to whether the matching picture fields are filled.
                Return Me.pdf_detail_outside_pictureField
            End Get
            Set(ByVal value As Boolean)
                ' When the value equals the stored one, the setter returns without touching the
                ' field or raising anything.
                If (Me.pdf_detail_outside_pictureField.Equals(value) <> True) Then
                    Me.pdf_detail_outside_pictureField = value
                    Me.RaisePropertyChanged("pdf_detail_outside_picture")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Pdf_detail_zubehoer ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property pdf_detail_zubehoer() As Boolean
            Get
                ' pdf_detail_zubehoer sorts last among the flags, so it is written after the three
                ' other pdf_detail members on the wire.
                Return Me.pdf_detail_zubehoerField
            End Get
            Set(ByVal value As Boolean)
                ' Same value comparison as the other Boolean setters: only a change between True
                ' and False notifies.
                If (Me.pdf_detail_zubehoerField.Equals(value) <> True) Then
                    Me.pdf_detail_zubehoerField = value
                    Me.RaisePropertyChanged("pdf_detail_zubehoer")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Picture_guid ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property picture_guid() As String
            Get
                ' The picture_guid element is read into this field through the setter; when the
                ' element is missing, the setter is not called at all.
                Return Me.picture_guidField
            End Get
            Set(ByVal value As String)
                ' Because deserialization goes through this setter, PropertyChanged fires while
                ' reading, but a freshly created instance has no handlers yet, so nothing observes
                ' it.
                If (Object.ReferenceEquals(Me.picture_guidField, value) <> True) Then
                    Me.picture_guidField = value
                    Me.RaisePropertyChanged("picture_guid")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Picture_inside_guid ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property picture_inside_guid() As String
            Get
                ' picture_inside_guid is written after picture_guid and before picture_inside_url
                ' on the wire, following ordinal name order.
                Return Me.picture_inside_guidField
            End Get
            Set(ByVal value As String)
                ' Reference comparison again: a new but identical string counts as a change.
                If (Object.ReferenceEquals(Me.picture_inside_guidField, value) <> True) Then
                    Me.picture_inside_guidField = value
                    Me.RaisePropertyChanged("picture_inside_guid")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Picture_inside_url ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property picture_inside_url() As String
            Get
                ' Returned exactly as stored; no conversion between guid and url happens in this
                ' class.
                Return Me.picture_inside_urlField
            End Get
            Set(ByVal value As String)
                ' The event name matches the property so a binding on picture_inside_url
                ' refreshes; a mismatch would leave that binding stale.
                If (Object.ReferenceEquals(Me.picture_inside_urlField, value) <> True) Then
                    Me.picture_inside_urlField = value
                    Me.RaisePropertyChanged("picture_inside_url")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Picture_url ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property picture_url() As String
            Get
                ' picture_url sorts after picture_inside_url, because the comparison hits "i"
                ' against "u" at the eighth character.
                Return Me.picture_urlField
            End Get
            Set(ByVal value As String)
                ' Only the reference matters here, so repeated reads and writes of the same
                ' instance are cheap and silent.
                If (Object.ReferenceEquals(Me.picture_urlField, value) <> True) Then
                    Me.picture_urlField = value
                    Me.RaisePropertyChanged("picture_url")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Position_id ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property position_id() As String
            Get
                ' position_id is text even though it is used as an id, so callers that compare ids
                ' should compare strings, not numbers.
                Return Me.position_idField
            End Get
            Set(ByVal value As String)
                ' Clearing the value with Nothing notifies once; later Nothing assignments are
                ' skipped.
                If (Object.ReferenceEquals(Me.position_idField, value) <> True) Then
                    Me.position_idField = value
                    Me.RaisePropertyChanged("position_id")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Qr_code ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property qr_code() As String
            Get
                ' The qr_code text is carried through unchanged; this class neither generates nor
                ' decodes it.
                Return Me.qr_codeField
            End Get
            Set(ByVal value As String)
                ' Assigning the same instance returns early, so no event fires.
                If (Object.ReferenceEquals(Me.qr_codeField, value) <> True) Then
                    Me.qr_codeField = value
                    Me.RaisePropertyChanged("qr_code")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Token ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property token() As String
            Get
                ' token is serialized like every other member, with no special handling.
                Return Me.tokenField
            End Get
            Set(ByVal value As String)
                ' As with the other strings, a token rebuilt from equal text still raises the
                ' event.
                If (Object.ReferenceEquals(Me.tokenField, value) <> True) Then
                    Me.tokenField = value
                    Me.RaisePropertyChanged("token")
                End If
            End Set
        End Property

        '''<summary>
        '''Tritt ein, wenn ein Eigenschaftswert geändert wird.
        '''</summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        '''<summary>
        '''Wird aufgerufen, wenn der Wert einer Eigenschaft geändert wird.
        '''</summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' RaiseEvent does nothing when no handler is attached, so each setter can call this
            ' without checking. Handlers run synchronously on the caller's thread before the
            ' setter returns, so a slow or throwing handler delays or aborts the assignment's
            ' caller, though the field is already updated.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' The contract name differs from nothing else in this class, so keep it in step with the
    ''' service when renaming. DataContractAttribute makes the serializer use only the DataMember
    ''' properties; Serializable and DebuggerStepThrough behave as on Information.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="KundenseitigeGriffmontage", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.Konfiguraion"),  _
     Serializable()>  _
    Public Class KundenseitigeGriffmontage
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Same role as in Information: it holds unmapped elements for the return trip and is
        ''' skipped by field-based formatters.
        ''' </summary>
        <System.NonSerialized()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' The four Double fields start at 0.0, so an absent ga element reads as zero, not as a
        ''' missing value.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private gaField As Double

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private gbField As Double

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private gcField As Double

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private gdField As Double

        ''' <summary>
        ''' Holds a value of type Seite; when the element is absent it keeps that type's default.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private seiteField As Seite

        '''<summary>
        '''Ruft Extensiondata ab bzw. legt diese fest.
        '''</summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                ' Nothing until the serializer fills it while reading an instance that carried
                ' unknown elements.
                Return Me.extensionDataField
            End Get
            Set(ByVal value As System.Runtime.Serialization.ExtensionDataObject)
                ' Setting a different object here replaces the preserved unknown elements; no
                ' event is raised.
                Me.extensionDataField = value
            End Set
        End Property

        '''<summary>
        '''Ruft Ga ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ga() As Double
            Get
                ' The serializer writes ga, gb, gc, gd, seite in that ordinal order.
                Return Me.gaField
            End Get
            Set(ByVal value As Double)
                ' Double.Equals treats NaN as equal to NaN, so assigning NaN again raises nothing.
                ' It also treats 0.0 and -0.0 as equal, so writing -0.0 over a stored 0.0 keeps
                ' the positive zero in the field.
                If (Me.gaField.Equals(value) <> True) Then
                    Me.gaField = value
                    Me.RaisePropertyChanged("ga")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Gb ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property gb() As Double
            Get
                ' Returns the stored Double unchanged; no rounding is applied on get or set.
                Return Me.gbField
            End Get
            Set(ByVal value As Double)
                ' The comparison is exact, with no tolerance. With 0.1 + 0.2 stored, assigning 0.3
                ' fires the event, because the two differ in the last bit.
                If (Me.gbField.Equals(value) <> True) Then
                    Me.gbField = value
                    Me.RaisePropertyChanged("gb")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Gc ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property gc() As Double
            Get
                ' Read back exactly as the serializer parsed it, at full Double precision.
                Return Me.gcField
            End Get
            Set(ByVal value As Double)
                ' Only a bitwise-different value (apart from the zero and NaN cases) stores and
                ' notifies.
                If (Me.gcField.Equals(value) <> True) Then
                    Me.gcField = value
                    Me.RaisePropertyChanged("gc")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Gd ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property gd() As Double
            Get
                ' Like ga, gd reads 0.0 when its element is missing.
                Return Me.gdField
            End Get
            Set(ByVal value As Double)
                ' Assigning the current value is a no-op, so repeated UI writes of the same number
                ' stay quiet.
                If (Me.gdField.Equals(value) <> True) Then
                    Me.gdField = value
                    Me.RaisePropertyChanged("gd")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Seite ab bzw. legt diese fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property seite() As Seite
            Get
                ' Returns the stored Seite value, or that type's default if it was never set.
                Return Me.seiteField
            End Get
            Set(ByVal value As Seite)
                ' The Equals of the Seite type decides equality here. When it reports the same
                ' value, nothing is stored or raised.
                If (Me.seiteField.Equals(value) <> True) Then
                    Me.seiteField = value
                    Me.RaisePropertyChanged("seite")
                End If
            End Set
        End Property

        '''<summary>
        '''Tritt ein, wenn ein Eigenschaftswert geändert wird.
        '''</summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        '''<summary>
        '''Wird aufgerufen, wenn der Wert einer Eigenschaft geändert wird.
        '''</summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Same behaviour as in Information: this does nothing without subscribers and runs
            ' handlers synchronously.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Third contract in the same namespace. DataContractAttribute again makes the serializer use
    ''' only the DataMember properties, while Serializable and DebuggerStepThrough behave as on the
    ''' other two classes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Koordinaten", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.Konfiguraion"),  _
     Serializable()>  _
    Public Class Koordinaten
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Keeps unmapped elements for the return trip, as in the other classes.
        ''' </summary>
        <System.NonSerialized()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' Integer fields start at 0, so a missing bxa element is indistinguishable from a real 0.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private bxaField As Integer

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private bxbField As Integer

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private byaField As Integer

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private bybField As Integer

        ''' <summary>
        ''' The Decimal fields keep the scale they were given. 1.5 and 1.50 are stored differently,
        ''' although they compare as equal.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private maxField As Decimal

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private maxsheetiField As Decimal

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private maxsheetoField As Decimal

        ''' <summary>
        ''' min and max are independent fields; nothing in this class checks that min is not greater
        ''' than max, for the plain pair or for the sheet pairs.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private minField As Decimal

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private minsheetiField As Decimal

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private minsheetoField As Decimal

        ''' <summary>
        ''' The integer groups sort on the wire as b..., max..., min..., si..., so..., vi..., vo...,
        ''' since ordinal order puts lowercase names by letter.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private sixaField As Integer

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private sixbField As Integer

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private siyaField As Integer

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private siybField As Integer

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private soxaField As Integer

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private soxbField As Integer

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private soyaField As Integer

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private soybField As Integer

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private vixaField As Integer

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private vixbField As Integer

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private viyaField As Integer

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private viybField As Integer

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private voxaField As Integer

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private voxbField As Integer

        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private voyaField As Integer

        ''' <summary>
        ''' voyb is the last member written for this contract.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private voybField As Integer

        '''<summary>
        '''Ruft Extensiondata ab bzw. legt diese fest.
        '''</summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                ' Nothing unless the serializer met unknown elements while reading.
                Return Me.extensionDataField
            End Get
            Set(ByVal value As System.Runtime.Serialization.ExtensionDataObject)
                ' Replacing this object discards any preserved unknown elements.
                Me.extensionDataField = value
            End Set
        End Property

        '''<summary>
        '''Ruft Bxa ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property bxa() As Integer
            Get
                ' Returns the stored Integer; there is no range check, so negative values pass
                ' through.
                Return Me.bxaField
            End Get
            Set(ByVal value As Integer)
                ' Integer.Equals is plain value comparison, so only a different number stores and
                ' notifies.
                If (Me.bxaField.Equals(value) <> True) Then
                    Me.bxaField = value
                    Me.RaisePropertyChanged("bxa")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Bxb ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property bxb() As Integer
            Get
                ' Read and written as a whole number, so any fraction the service might send fails
                ' parsing rather than being rounded.
                Return Me.bxbField
            End Get
            Set(ByVal value As Integer)
                ' Assigning the current value returns early without an event.
                If (Me.bxbField.Equals(value) <> True) Then
                    Me.bxbField = value
                    Me.RaisePropertyChanged("bxb")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Bya ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property bya() As Integer
            Get
                ' bya starts at 0 like every Integer here.
                Return Me.byaField
            End Get
            Set(ByVal value As Integer)
                ' Same value check as bxa: an equal number is ignored.
                If (Me.byaField.Equals(value) <> True) Then
                    Me.byaField = value
                    Me.RaisePropertyChanged("bya")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Byb ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property byb() As Integer
            Get
                ' Returned as stored.
                Return Me.bybField
            End Get
            Set(ByVal value As Integer)
                ' Only an actual change notifies; repeated writes of one number are silent.
                If (Me.bybField.Equals(value) <> True) Then
                    Me.bybField = value
                    Me.RaisePropertyChanged("byb")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Max ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property max() As Decimal
            Get
                ' max is Decimal, not Double, so values such as 0.1 are held exactly and compare
                ' without binary rounding error.
                Return Me.maxField
            End Get
            Set(ByVal value As Decimal)
                ' Decimal.Equals compares the numeric value and ignores scale. With 1.5 stored,
                ' assigning 1.50 counts as equal, so the field keeps 1.5 and the trailing zero
                ' never reaches the serializer.
                If (Me.maxField.Equals(value) <> True) Then
                    Me.maxField = value
                    Me.RaisePropertyChanged("max")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Maxsheeti ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property maxsheeti() As Decimal
            Get
                ' Returns the Decimal with whatever scale it was stored with.
                Return Me.maxsheetiField
            End Get
            Set(ByVal value As Decimal)
                ' Decimal comparison as for max: 2.0 over 2 is treated as no change.
                If (Me.maxsheetiField.Equals(value) <> True) Then
                    Me.maxsheetiField = value
                    Me.RaisePropertyChanged("maxsheeti")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Maxsheeto ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property maxsheeto() As Decimal
            Get
                ' An absent maxsheeto element leaves 0, which sits inside any limit range that
                ' includes zero.
                Return Me.maxsheetoField
            End Get
            Set(ByVal value As Decimal)
                ' Only a numerically different value updates the field.
                If (Me.maxsheetoField.Equals(value) <> True) Then
                    Me.maxsheetoField = value
                    Me.RaisePropertyChanged("maxsheeto")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Min ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property min() As Decimal
            Get
                ' min reads 0 when missing, just like max, so both limits can end up at zero
                ' together.
                Return Me.minField
            End Get
            Set(ByVal value As Decimal)
                ' Example: with 0 stored, assigning 0.00 is equal in value, so nothing is stored
                ' and no event fires.
                If (Me.minField.Equals(value) <> True) Then
                    Me.minField = value
                    Me.RaisePropertyChanged("min")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Minsheeti ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property minsheeti() As Decimal
            Get
                ' Returned as stored, including its scale.
                Return Me.minsheetiField
            End Get
            Set(ByVal value As Decimal)
                ' Scale-only differences are ignored here too.
                If (Me.minsheetiField.Equals(value) <> True) Then
                    Me.minsheetiField = value
                    Me.RaisePropertyChanged("minsheeti")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Minsheeto ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property minsheeto() As Decimal
            Get
                ' Defaults to 0 when absent.
                Return Me.minsheetoField
            End Get
            Set(ByVal value As Decimal)
                ' Only a different numeric value stores and notifies.
                If (Me.minsheetoField.Equals(value) <> True) Then
                    Me.minsheetoField = value
                    Me.RaisePropertyChanged("minsheeto")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Sixa ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property sixa() As Integer
            Get
                ' The si..., so..., vi... and vo... fields each come in xa, xb, ya, yb quadruples;
                ' this class neither relates nor checks them.
                Return Me.sixaField
            End Get
            Set(ByVal value As Integer)
                ' Plain Integer comparison.
                If (Me.sixaField.Equals(value) <> True) Then
                    Me.sixaField = value
                    Me.RaisePropertyChanged("sixa")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Sixb ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property sixb() As Integer
            Get
                ' Returned without conversion.
                Return Me.sixbField
            End Get
            Set(ByVal value As Integer)
                ' Equal numbers are ignored.
                If (Me.sixbField.Equals(value) <> True) Then
                    Me.sixbField = value
                    Me.RaisePropertyChanged("sixb")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Siya ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property siya() As Integer
            Get
                ' siya reads 0 if its element is missing.
                Return Me.siyaField
            End Get
            Set(ByVal value As Integer)
                ' Only a real change notifies.
                If (Me.siyaField.Equals(value) <> True) Then
                    Me.siyaField = value
                    Me.RaisePropertyChanged("siya")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Siyb ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property siyb() As Integer
            Get
                ' Returned as stored.
                Return Me.siybField
            End Get
            Set(ByVal value As Integer)
                ' Same Integer check as the other coordinates.
                If (Me.siybField.Equals(value) <> True) Then
                    Me.siybField = value
                    Me.RaisePropertyChanged("siyb")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Soxa ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property soxa() As Integer
            Get
                ' soxa begins the so... group on the wire.
                Return Me.soxaField
            End Get
            Set(ByVal value As Integer)
                ' Assigning the current value is a no-op.
                If (Me.soxaField.Equals(value) <> True) Then
                    Me.soxaField = value
                    Me.RaisePropertyChanged("soxa")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Soxb ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property soxb() As Integer
            Get
                ' Returned as stored.
                Return Me.soxbField
            End Get
            Set(ByVal value As Integer)
                ' Plain value comparison.
                If (Me.soxbField.Equals(value) <> True) Then
                    Me.soxbField = value
                    Me.RaisePropertyChanged("soxb")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Soya ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property soya() As Integer
            Get
                ' Defaults to 0.
                Return Me.soyaField
            End Get
            Set(ByVal value As Integer)
                ' Only a different number stores and notifies.
                If (Me.soyaField.Equals(value) <> True) Then
                    Me.soyaField = value
                    Me.RaisePropertyChanged("soya")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Soyb ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property soyb() As Integer
            Get
                ' Returned as stored.
                Return Me.soybField
            End Get
            Set(ByVal value As Integer)
                ' Equal values are skipped.
                If (Me.soybField.Equals(value) <> True) Then
                    Me.soybField = value
                    Me.RaisePropertyChanged("soyb")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Vixa ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property vixa() As Integer
            Get
                ' vixa begins the vi... group, which is written before the vo... group.
                Return Me.vixaField
            End Get
            Set(ByVal value As Integer)
                ' Integer comparison as for the other coordinates.
                If (Me.vixaField.Equals(value) <> True) Then
                    Me.vixaField = value
                    Me.RaisePropertyChanged("vixa")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Vixb ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property vixb() As Integer
            Get
                ' Returned unchanged.
                Return Me.vixbField
            End Get
            Set(ByVal value As Integer)
                ' No event for an unchanged value.
                If (Me.vixbField.Equals(value) <> True) Then
                    Me.vixbField = value
                    Me.RaisePropertyChanged("vixb")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Viya ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property viya() As Integer
            Get
                ' Defaults to 0 when absent.
                Return Me.viyaField
            End Get
            Set(ByVal value As Integer)
                ' Only a real change notifies.
                If (Me.viyaField.Equals(value) <> True) Then
                    Me.viyaField = value
                    Me.RaisePropertyChanged("viya")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Viyb ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property viyb() As Integer
            Get
                ' Returned as stored.
                Return Me.viybField
            End Get
            Set(ByVal value As Integer)
                ' Same check as the rest.
                If (Me.viybField.Equals(value) <> True) Then
                    Me.viybField = value
                    Me.RaisePropertyChanged("viyb")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Voxa ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property voxa() As Integer
            Get
                ' voxa begins the last group written.
                Return Me.voxaField
            End Get
            Set(ByVal value As Integer)
                ' Equal numbers do nothing.
                If (Me.voxaField.Equals(value) <> True) Then
                    Me.voxaField = value
                    Me.RaisePropertyChanged("voxa")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Voxb ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property voxb() As Integer
            Get
                ' Returned unchanged.
                Return Me.voxbField
            End Get
            Set(ByVal value As Integer)
                ' Plain value comparison.
                If (Me.voxbField.Equals(value) <> True) Then
                    Me.voxbField = value
                    Me.RaisePropertyChanged("voxb")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Voya ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property voya() As Integer
            Get
                ' Defaults to 0.
                Return Me.voyaField
            End Get
            Set(ByVal value As Integer)
                ' Only a real change notifies.
                If (Me.voyaField.Equals(value) <> True) Then
                    Me.voyaField = value
                    Me.RaisePropertyChanged("voya")
                End If
            End Set
        End Property

        '''<summary>
        '''Ruft Voyb ab bzw. legt diesen fest.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property voyb() As Integer
            Get
                ' voyb is returned as stored and is the final element on the wire.
                Return Me.voybField
            End Get
            Set(ByVal value As Integer)
                ' Same Integer check; the final "voyb" literal must stay equal to the property
                ' name for bindings to match.
                If (Me.voybField.Equals(value) <> True) Then
                    Me.voybField = value
                    Me.RaisePropertyChanged("voyb")
                End If
            End Set
        End Property

        '''<summary>
        '''Tritt ein, wenn ein Eigenschaftswert geändert wird.
        '''</summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        '''<summary>
        '''Wird aufgerufen, wenn der Wert einer Eigenschaft geändert wird.
        '''</summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' As in the other classes, this does nothing without subscribers, and handlers run
            ' synchronously before the setter returns.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
#End Region


#Region "Services"

#End Region

End Namespace
