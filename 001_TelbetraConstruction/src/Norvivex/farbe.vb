' Describes an entity with several text fields, a numeric id, an optional web sort value and a
' Boolean flag, all serialized through data-contract properties. Every setter is guarded: strings
' are compared by reference, and value types and the nullable by Equals. Only a detected change
' overwrites the field and calls the inherited RaisePropertyChanged with the literal property
' name. Because IsReference is set, an instance reached twice in one object graph is written once,
' and later occurrences refer back to it.
Imports Telbetra.Construction
Imports System.Runtime.Serialization

Namespace Global.Norvivex
<Serializable(), _
 DebuggerStepThrough(), _
 System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0"), _
 DataContract(Name:="farbe", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.designerModel", IsReference:=True)> _
Partial Public Class farbe
    Inherits EntityObject

#Region "member"
    ''' <summary>
    ''' OptionalField lets formatter-based deserialization accept a stream that lacks this field,
    ''' leaving it Nothing instead of failing. The same attribute on each field below gives each of
    ''' them the same tolerance.
    ''' </summary>
    <OptionalField()> Private as400idField As String
    <OptionalField()> Private bezeichnungField As String
    <OptionalField()> Private dateinamenField As String
    <OptionalField()> Private guidField As String
    <OptionalField()> Private idField As Long
    <OptionalField()> Private internal_bezeichnungField As String
    <OptionalField()> Private memoField As String
    <OptionalField()> Private rgbField As String
    ''' <summary>
    ''' Nullable, so "no value" can be told apart from a stored 0; it starts as Nothing.
    ''' </summary>
    <OptionalField()> Private sort_webField As Int32?
    ''' <summary>
    ''' Starts False, and data that lacks this member leaves it False.
    ''' </summary>
    <OptionalField()> Private standardField As Boolean
#End Region

    ''' <summary>
    ''' Without an explicit Name, the DataMember takes the property name. Renaming a property here
    ''' therefore changes the element name that is read and written, and data under the old name is
    ''' no longer mapped.
    ''' </summary>
    <DataMember()> _
    Public Property as400id() As String
        Get
            Return Me.as400idField
        End Get
        Set(ByVal value As String)
            If Not Object.ReferenceEquals(Me.as400idField, value) Then
                Me.as400idField = value
                Me.RaisePropertyChanged("as400id")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property bezeichnung() As String
        Get
            Return Me.bezeichnungField
        End Get
        Set(ByVal value As String)
            If Not Object.ReferenceEquals(Me.bezeichnungField, value) Then
                Me.bezeichnungField = value
                Me.RaisePropertyChanged("bezeichnung")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property dateinamen() As String
        Get
            Return Me.dateinamenField
        End Get
        Set(ByVal value As String)
            If Not Object.ReferenceEquals(Me.dateinamenField, value) Then
                Me.dateinamenField = value
                Me.RaisePropertyChanged("dateinamen")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property guid() As String
        Get
            Return Me.guidField
        End Get
        Set(ByVal value As String)
            If Not Object.ReferenceEquals(Me.guidField, value) Then
                Me.guidField = value
                Me.RaisePropertyChanged("guid")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property id() As Long
        Get
            Return Me.idField
        End Get
        Set(ByVal value As Long)
            ' Long.Equals compares values: assigning 7 when 7 is stored skips both the write and
            ' the call, while assigning 8 performs both.
            If Not Me.idField.Equals(value) Then
                Me.idField = value
                Me.RaisePropertyChanged("id")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property internal_bezeichnung() As String
        Get
            Return Me.internal_bezeichnungField
        End Get
        Set(ByVal value As String)
            If Not Object.ReferenceEquals(Me.internal_bezeichnungField, value) Then
                Me.internal_bezeichnungField = value
                Me.RaisePropertyChanged("internal_bezeichnung")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property memo() As String
        Get
            Return Me.memoField
        End Get
        Set(ByVal value As String)
            If Not Object.ReferenceEquals(Me.memoField, value) Then
                Me.memoField = value
                Me.RaisePropertyChanged("memo")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property rgb() As String
        Get
            Return Me.rgbField
        End Get
        Set(ByVal value As String)
            If Not Object.ReferenceEquals(Me.rgbField, value) Then
                Me.rgbField = value
                Me.RaisePropertyChanged("rgb")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property sort_web() As Int32?
        Get
            Return Me.sort_webField
        End Get
        Set(ByVal value As Int32?)
            ' Nullable Equals treats two empty values as equal, so Nothing over Nothing is
            ' ignored. Nothing over 0, or 0 over Nothing, counts as a change and raises.
            If Not Me.sort_webField.Equals(value) Then
                Me.sort_webField = value
                Me.RaisePropertyChanged("sort_web")
            End If
        End Set
    End Property

    <DataMember()> _
    Public Property standard() As Boolean
        Get
            Return Me.standardField
        End Get
        Set(ByVal value As Boolean)
            If Not Me.standardField.Equals(value) Then
                Me.standardField = value
                Me.RaisePropertyChanged("standard")
            End If
        End Set
    End Property

End Class
End Namespace
