' Serves as the root data contract for the entity types and complex types, giving each two shared
' behaviours. It keeps unknown XML members so they can be written back, and it raises
' PropertyChanged for setters in derived classes. Like EntityObject, it uses the framework
' contract name and namespace with IsReference set to True. Its KnownType list is a superset of
' EntityObject's, adding EntityObject itself, ComplexObject, mehrpreisitem, userrestrictions and
' tuerkatalogitem. Any type that may be sent where StructuralObject is declared must appear in
' this list.
Option Explicit On
Option Strict On
Option Infer Off

Imports Telbetra.Construction
Namespace Global.Norvivex

    ''' <summary>
    ''' Baseclass for any structural object.
    ''' </summary>
    <System.Serializable()>
    <System.Diagnostics.DebuggerStepThrough()>
    <System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0")>
    <System.Runtime.Serialization.DataContractAttribute(Name:="StructuralObject", [Namespace]:="http://schemas.datacontract.org/2004/07/System.Data.Objects.DataClasses", IsReference:=True)>
    <System.Runtime.Serialization.KnownType(GetType(EntityObject))>
    <System.Runtime.Serialization.KnownType(GetType(model))>
    <System.Runtime.Serialization.KnownType(GetType(gruppen))>
    <System.Runtime.Serialization.KnownType(GetType(tuerserie))>
    <System.Runtime.Serialization.KnownType(GetType(tuerprogramm))>
    <System.Runtime.Serialization.KnownType(GetType(farbe))>
    <System.Runtime.Serialization.KnownType(GetType(dekor))>
    <System.Runtime.Serialization.KnownType(GetType(designstruktur))>
    <System.Runtime.Serialization.KnownType(GetType(ornamentrahmen))>
    <System.Runtime.Serialization.KnownType(GetType(glas))>
    <System.Runtime.Serialization.KnownType(GetType(variante))>
    <System.Runtime.Serialization.KnownType(GetType(modelltyp))>
    <System.Runtime.Serialization.KnownType(GetType(kunden_farben_folien))>
    <System.Runtime.Serialization.KnownType(GetType(kundenbild))>
    <System.Runtime.Serialization.KnownType(GetType(technischeglaeser))>
    <System.Runtime.Serialization.KnownType(GetType(sprosse))>
    <System.Runtime.Serialization.KnownType(GetType(benutzerstore))>
    <System.Runtime.Serialization.KnownType(GetType(paneel))>
    <System.Runtime.Serialization.KnownType(GetType(sonderglas))>
    <System.Runtime.Serialization.KnownType(GetType(glasaufbau))>
    <System.Runtime.Serialization.KnownType(GetType(kundenelemente))>
    <System.Runtime.Serialization.KnownType(GetType(zubehoer))>
    <System.Runtime.Serialization.KnownType(GetType(aufsatzvariante))>
    <System.Runtime.Serialization.KnownType(GetType(kundenpreis))>
    <System.Runtime.Serialization.KnownType(GetType(dokumente))>
    <System.Runtime.Serialization.KnownType(GetType(haendler))>
    <System.Runtime.Serialization.KnownType(GetType(profilhersteller))>
    <System.Runtime.Serialization.KnownType(GetType(kunden_katalog))>
    <System.Runtime.Serialization.KnownType(GetType(ComplexObject))>
    <System.Runtime.Serialization.KnownType(GetType(mehrpreisitem))>
    <System.Runtime.Serialization.KnownType(GetType(userrestrictions))>
    <System.Runtime.Serialization.KnownType(GetType(tuerkatalogitem))>
    Public Class StructuralObject
        Implements System.Runtime.Serialization.IExtensibleDataObject,
                   System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' NonSerialized keeps this field out of Serializable formatting. Under
        ''' DataContractSerializer, the data is handled through IExtensibleDataObject.ExtensionData
        ''' instead.
        ''' </summary>
        <System.NonSerialized()>
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' When reading, DataContractSerializer stores here any elements that this contract does
        ''' not declare. When writing, it emits them again. As a result, extra fields sent by the
        ''' service are not lost when an object is sent back unchanged.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal Value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = Value
            End Set
        End Property

#Region "Services Client Helper functions."
        ''' <summary>
        ''' Both setters in these files raise this event only when the stored value actually
        ''' changes.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' This is Protected, so only derived classes raise the event, for example the EntityKey
        ''' setter in EntityObject. RaiseEvent does nothing when no handler is attached.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub

#End Region

    End Class

End Namespace
