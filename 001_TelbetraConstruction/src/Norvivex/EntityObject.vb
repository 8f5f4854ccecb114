' Extends StructuralObject with a serialized EntityKey, adding it to the change notification and
' extension data the base provides. The data contract name and namespace are those of EntityObject
' in the System.Data.Objects.DataClasses namespace. With IsReference set to True, the serializer
' writes shared instances once and refers back to them, so object identity survives a round trip.
' The KnownType list names the entity classes that may appear where EntityObject is declared. A
' derived type that is not on this list fails to deserialize in that position.
Option Explicit On
Option Strict On
Option Infer Off


Imports Telbetra.Construction
Namespace Global.Norvivex

    ''' <summary>
    ''' Base class for entities.
    ''' </summary>
    ''' <remarks>This is required to have an explicit EntityKey property on all entities.</remarks>
    <System.Serializable()>
    <System.Diagnostics.DebuggerStepThrough()>
    <System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0")>
    <System.Runtime.Serialization.DataContractAttribute(Name:="EntityObject", [Namespace]:="http://schemas.datacontract.org/2004/07/System.Data.Objects.DataClasses", IsReference:=True)>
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
    Public Class EntityObject
        Inherits StructuralObject

        ''' <summary>
        ''' OptionalField lets the Serializable formatter read data that lacks this field. In that
        ''' case EntityKey stays Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalField()>
        Private EntityKeyField As EntityKey

        ''' <summary>
        ''' Specifies the unique identifier of this entity.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property EntityKey() As EntityKey
            Get
                Return Me.EntityKeyField
            End Get
            Set(ByVal value As EntityKey)
                ' The comparison is by reference, so assigning the same instance raises no event.
                ' A different EntityKey instance raises PropertyChanged even if it holds equal
                ' values.
                If Not Object.ReferenceEquals(Me.EntityKeyField, value) Then
                    Me.EntityKeyField = value
                    ' The string passed must match the property name exactly, because binding
                    ' listeners compare against it.
                    Me.RaisePropertyChanged("EntityKey")
                End If
            End Set
        End Property

    End Class

End Namespace
