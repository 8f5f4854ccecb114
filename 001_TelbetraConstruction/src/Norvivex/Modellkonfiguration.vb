Imports Telbetra.Construction
Imports System.Runtime.Serialization

Namespace Global.Norvivex

''' <summary>
''' The DataContract name and namespace, not the VB class name, decide how this type appears when
''' serialized. Each DataMember has no explicit Name, so the lower-case property names are the
''' element names, and renaming a property changes the wire format. DebuggerStepThrough makes the
''' debugger step over these accessors.
''' </summary>
<Serializable(), DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"), DataContract(Name:="Modellkonfiguration", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.Konfiguraion")>
Public Class Modellkonfiguration
    Implements IExtensibleDataObject

    ''' <summary>
    ''' Not a DataMember. Through IExtensibleDataObject, DataContractSerializer puts any incoming
    ''' members that this class does not map into this object and writes them back out, so unknown
    ''' fields survive a round trip.
    ''' </summary>
    Public Property ExtensionData As ExtensionDataObject Implements IExtensibleDataObject.ExtensionData

    <DataMember()>
    Public Property bezeichnung As String

    ''' <summary>
    ''' Without an Order setting, DataContractSerializer writes members in alphabetical order, and
    ''' the properties here already follow that order.
    ''' </summary>
    <DataMember()>
    Public Property breite_fuellung As Double

    <DataMember()>
    Public Property fertigungszeit As String

    <DataMember()>
    Public Property fuellung_blockmass As Double

    ''' <summary>
    ''' glas_aussen and glas_innen use the same Glas1 contract type and differ only by member name.
    ''' </summary>
    <DataMember()>
    Public Property glas_aussen As Glas1

    <DataMember()>
    Public Property glas_innen As Glas1

    <DataMember()>
    Public Property hoehe_fuellung As Double

    <DataMember()>
    Public Property informationen As Information

    <DataMember()>
    Public Property layer As Global.Norvivex.Layer()

    <DataMember()>
    Public Property mehrpreise As Mehrpreis()

    <DataMember()>
    Public Property positionstext As String

    <DataMember()>
    Public Property positionstext_kurz As String

    ''' <summary>
    ''' preis, preis_brutto and preis_netto are three independent Doubles. Nothing in this class
    ''' computes one from the others or keeps them consistent.
    ''' </summary>
    <DataMember()>
    Public Property preis As Double

    <DataMember()>
    Public Property preis_brutto As Double

    <DataMember()>
    Public Property preis_netto As Double

    ''' <summary>
    ''' psi, ug and up are Strings, not numbers, so any arithmetic needs a parse step that may fail.
    ''' </summary>
    <DataMember()>
    Public Property psi As String

    <DataMember()>
    Public Property sockelblech As Global.Norvivex.Sockelblech

    <DataMember()>
    Public Property staerke_fuellung As Double

    <DataMember()>
    Public Property ug As String

    <DataMember()>
    Public Property up As String

    <DataMember()>
    Public Property zubehoer As Zubehoer1()
End Class

''' <summary>
''' The contract name is "Zubehoer" while the class is Zubehoer1, so the class can be renamed
''' without changing the serialized name, but changing Name:= breaks matching.
''' </summary>
<Serializable(), DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"), DataContract(Name:="Zubehoer", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.Konfiguraion")>
Public Class Zubehoer1
    Implements IExtensibleDataObject

    Public Property ExtensionData As ExtensionDataObject Implements IExtensibleDataObject.ExtensionData

    <DataMember()>
    Public Property bezeichnung As String

    <DataMember()>
    Public Property id As Integer

    <DataMember()>
    Public Property key As String
End Class

''' <summary>
''' Has the same three members as Zubehoer1 (bezeichnung, id, key) but is a separate contract, so
''' the two cannot be used in place of each other.
''' </summary>
<Serializable(), DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"), DataContract(Name:="Sockelblech", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.Konfiguraion")>
Public Class Sockelblech
    Implements IExtensibleDataObject

    Public Property ExtensionData As ExtensionDataObject Implements IExtensibleDataObject.ExtensionData

    <DataMember()>
    Public Property bezeichnung As String

    <DataMember()>
    Public Property id As Integer

    <DataMember()>
    Public Property key As String
End Class

''' <summary>
''' No DataMembers are declared, so everything received for this type ends up only in ExtensionData.
''' </summary>
<Serializable(), DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"), DataContract(Name:="Standardkonfiguration", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.Konfiguraion")>
Public Class Standardkonfiguration
    Implements IExtensibleDataObject

    Public Property ExtensionData As ExtensionDataObject Implements IExtensibleDataObject.ExtensionData
End Class

<Serializable(), DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"), DataContract(Name:="StatusMessage", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.Konfiguraion")>
Public Class StatusMessage
    Implements IExtensibleDataObject

    Public Property ExtensionData As ExtensionDataObject Implements IExtensibleDataObject.ExtensionData
End Class

''' <summary>
''' IsReference:=True makes the serializer keep object identity: an instance reached more than once
''' is written once and then referred to by id. Members come from ComplexObject, not from this
''' class.
''' </summary>
<Serializable(), DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"), DataContract(Name:="mehrpreisitem", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.designerModel", IsReference:=True)>
Public Class mehrpreisitem
    Inherits ComplexObject
End Class

<Serializable(), DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"), DataContract(Name:="userrestrictions", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.designerModel", IsReference:=True)>
Public Class userrestrictions
    Inherits ComplexObject
End Class

''' <summary>
''' This contract lives under the System.Data namespace rather than DataService, so both the
''' namespace and the name must match exactly for incoming data to bind.
''' </summary>
<Serializable(), DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"), DataContract(Name:="EntityKey", [Namespace]:="http://schemas.datacontract.org/2004/07/System.Data", IsReference:=True)>
Public Class EntityKey
    Implements IExtensibleDataObject

    Public Property ExtensionData As ExtensionDataObject Implements IExtensibleDataObject.ExtensionData
End Class

''' <summary>
''' The contract name is given explicitly and matches the class name character for character. Any
''' change to either string stops incoming data from binding to this class.
''' </summary>
<Serializable(), DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"), DataContract(Name:="EntityReferenceOfgruppenZcJNHlZT", [Namespace]:="http://schemas.datacontract.org/2004/07/System.Data.Objects.DataClasses", IsReference:=True)>
Public Class EntityReferenceOfgruppenZcJNHlZT
    Implements IExtensibleDataObject

    Public Property ExtensionData As ExtensionDataObject Implements IExtensibleDataObject.ExtensionData
End Class

<Serializable(), DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"), DataContract(Name:="EntityReferenceOftuerprogrammZcJNHlZT", [Namespace]:="http://schemas.datacontract.org/2004/07/System.Data.Objects.DataClasses", IsReference:=True)>
Public Class EntityReferenceOftuerprogrammZcJNHlZT
    Implements IExtensibleDataObject

    Public Property ExtensionData As ExtensionDataObject Implements IExtensibleDataObject.ExtensionData
End Class

<Serializable(), DebuggerStepThrough(), System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"), DataContract(Name:="EntityReferenceOftuerserieZcJNHlZT", [Namespace]:="http://schemas.datacontract.org/2004/07/System.Data.Objects.DataClasses", IsReference:=True)>
Public Class EntityReferenceOftuerserieZcJNHlZT
    Implements IExtensibleDataObject

    Public Property ExtensionData As ExtensionDataObject Implements IExtensibleDataObject.ExtensionData
End Class

End Namespace
