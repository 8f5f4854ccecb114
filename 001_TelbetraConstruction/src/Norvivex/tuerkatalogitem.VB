Option Explicit On
Option Strict On
Option Infer Off


Imports Telbetra.Construction
Namespace Global.Norvivex

    ''' <summary>
    ''' Entity class for type tuerkatalogitem.
    ''' </summary>
    <System.Serializable()>
    <System.Diagnostics.DebuggerStepThrough()>
    <System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0")>
    <System.Runtime.Serialization.DataContractAttribute(Name:="tuerkatalogitem", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.designerModel", IsReference:=True)>
    Public Class tuerkatalogitem
        Inherits ComplexObject

        <System.Runtime.Serialization.OptionalField()>
        Private aktionsnummerField As String

        <System.Runtime.Serialization.OptionalField()>
        Private aufsatz_beidseitigField As Boolean

        <System.Runtime.Serialization.OptionalField()>
        Private aufsatz_einseitigField As Boolean

        <System.Runtime.Serialization.OptionalField()>
        Private bezeichnungField As String

        <System.Runtime.Serialization.OptionalField()>
        Private einsatzField As Boolean

        <System.Runtime.Serialization.OptionalField()>
        Private fuellungsartField As Integer

        <System.Runtime.Serialization.OptionalField()>
        Private idField As Long

        <System.Runtime.Serialization.OptionalField()>
        Private innenansichtField As Boolean

        <System.Runtime.Serialization.OptionalField()>
        Private max_heightField As Integer

        <System.Runtime.Serialization.OptionalField()>
        Private max_height_aufsatz_aluField As Integer

        <System.Runtime.Serialization.OptionalField()>
        Private max_height_aufsatz_kuField As Integer

        <System.Runtime.Serialization.OptionalField()>
        Private max_height_einsatz_aluField As Integer

        <System.Runtime.Serialization.OptionalField()>
        Private max_widthField As Integer

        <System.Runtime.Serialization.OptionalField()>
        Private max_width_aufsatz_aluField As Integer

        <System.Runtime.Serialization.OptionalField()>
        Private max_width_aufsatz_kuField As Integer

        <System.Runtime.Serialization.OptionalField()>
        Private max_width_einsatz_aluField As Integer

        <System.Runtime.Serialization.OptionalField()>
        Private min_heightField As Integer

        <System.Runtime.Serialization.OptionalField()>
        Private min_weightField As Integer

        <System.Runtime.Serialization.OptionalField()>
        Private min_widthField As Integer

        <System.Runtime.Serialization.OptionalField()>
        Private modellgruppeField As Integer

        <System.Runtime.Serialization.OptionalField()>
        Private possible_materialsField As Integer

        <System.Runtime.Serialization.OptionalField()>
        Private preislisteField As Integer

        <System.Runtime.Serialization.OptionalField()>
        Private previewguidField As String

        <System.Runtime.Serialization.OptionalField()>
        Private programmField As String

        <System.Runtime.Serialization.OptionalField()>
        Private serieField As String

        <System.Runtime.Serialization.OptionalField()>
        Private typField As Integer

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property aktionsnummer() As String
            Get
                Return Me.aktionsnummerField
            End Get
            Set(ByVal value As String)
                If Not Object.ReferenceEquals(Me.aktionsnummerField, value) Then
                    Me.aktionsnummerField = value
                    Me.RaisePropertyChanged("aktionsnummer")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property aufsatz_beidseitig() As Boolean
            Get
                Return Me.aufsatz_beidseitigField
            End Get
            Set(ByVal value As Boolean)
                If Not Me.aufsatz_beidseitigField.Equals(value) Then
                    Me.aufsatz_beidseitigField = value
                    Me.RaisePropertyChanged("aufsatz_beidseitig")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property aufsatz_einseitig() As Boolean
            Get
                Return Me.aufsatz_einseitigField
            End Get
            Set(ByVal value As Boolean)
                If Not Me.aufsatz_einseitigField.Equals(value) Then
                    Me.aufsatz_einseitigField = value
                    Me.RaisePropertyChanged("aufsatz_einseitig")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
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

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property einsatz() As Boolean
            Get
                Return Me.einsatzField
            End Get
            Set(ByVal value As Boolean)
                If Not Me.einsatzField.Equals(value) Then
                    Me.einsatzField = value
                    Me.RaisePropertyChanged("einsatz")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property fuellungsart() As Integer
            Get
                Return Me.fuellungsartField
            End Get
            Set(ByVal value As Integer)
                If Not Me.fuellungsartField.Equals(value) Then
                    Me.fuellungsartField = value
                    Me.RaisePropertyChanged("fuellungsart")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property id() As Long
            Get
                Return Me.idField
            End Get
            Set(ByVal value As Long)
                If Not Me.idField.Equals(value) Then
                    Me.idField = value
                    Me.RaisePropertyChanged("id")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property innenansicht() As Boolean
            Get
                Return Me.innenansichtField
            End Get
            Set(ByVal value As Boolean)
                If Not Me.innenansichtField.Equals(value) Then
                    Me.innenansichtField = value
                    Me.RaisePropertyChanged("innenansicht")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property max_height() As Integer
            Get
                Return Me.max_heightField
            End Get
            Set(ByVal value As Integer)
                If Not Me.max_heightField.Equals(value) Then
                    Me.max_heightField = value
                    Me.RaisePropertyChanged("max_height")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property max_height_aufsatz_alu() As Integer
            Get
                Return Me.max_height_aufsatz_aluField
            End Get
            Set(ByVal value As Integer)
                If Not Me.max_height_aufsatz_aluField.Equals(value) Then
                    Me.max_height_aufsatz_aluField = value
                    Me.RaisePropertyChanged("max_height_aufsatz_alu")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property max_height_aufsatz_ku() As Integer
            Get
                Return Me.max_height_aufsatz_kuField
            End Get
            Set(ByVal value As Integer)
                If Not Me.max_height_aufsatz_kuField.Equals(value) Then
                    Me.max_height_aufsatz_kuField = value
                    Me.RaisePropertyChanged("max_height_aufsatz_ku")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property max_height_einsatz_alu() As Integer
            Get
                Return Me.max_height_einsatz_aluField
            End Get
            Set(ByVal value As Integer)
                If Not Me.max_height_einsatz_aluField.Equals(value) Then
                    Me.max_height_einsatz_aluField = value
                    Me.RaisePropertyChanged("max_height_einsatz_alu")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property max_width() As Integer
            Get
                Return Me.max_widthField
            End Get
            Set(ByVal value As Integer)
                If Not Me.max_widthField.Equals(value) Then
                    Me.max_widthField = value
                    Me.RaisePropertyChanged("max_width")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property max_width_aufsatz_alu() As Integer
            Get
                Return Me.max_width_aufsatz_aluField
            End Get
            Set(ByVal value As Integer)
                If Not Me.max_width_aufsatz_aluField.Equals(value) Then
                    Me.max_width_aufsatz_aluField = value
                    Me.RaisePropertyChanged("max_width_aufsatz_alu")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property max_width_aufsatz_ku() As Integer
            Get
                Return Me.max_width_aufsatz_kuField
            End Get
            Set(ByVal value As Integer)
                If Not Me.max_width_aufsatz_kuField.Equals(value) Then
                    Me.max_width_aufsatz_kuField = value
                    Me.RaisePropertyChanged("max_width_aufsatz_ku")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property max_width_einsatz_alu() As Integer
            Get
                Return Me.max_width_einsatz_aluField
            End Get
            Set(ByVal value As Integer)
                If Not Me.max_width_einsatz_aluField.Equals(value) Then
                    Me.max_width_einsatz_aluField = value
                    Me.RaisePropertyChanged("max_width_einsatz_alu")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property min_height() As Integer
            Get
                Return Me.min_heightField
            End Get
            Set(ByVal value As Integer)
                If Not Me.min_heightField.Equals(value) Then
                    Me.min_heightField = value
                    Me.RaisePropertyChanged("min_height")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property min_weight() As Integer
            Get
                Return Me.min_weightField
            End Get
            Set(ByVal value As Integer)
                If Not Me.min_weightField.Equals(value) Then
                    Me.min_weightField = value
                    Me.RaisePropertyChanged("min_weight")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property min_width() As Integer
            Get
                Return Me.min_widthField
            End Get
            Set(ByVal value As Integer)
                If Not Me.min_widthField.Equals(value) Then
                    Me.min_widthField = value
                    Me.RaisePropertyChanged("min_width")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property modellgruppe() As Integer
            Get
                Return Me.modellgruppeField
            End Get
            Set(ByVal value As Integer)
                If Not Me.modellgruppeField.Equals(value) Then
                    Me.modellgruppeField = value
                    Me.RaisePropertyChanged("modellgruppe")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property possible_materials() As Integer
            Get
                Return Me.possible_materialsField
            End Get
            Set(ByVal value As Integer)
                If Not Me.possible_materialsField.Equals(value) Then
                    Me.possible_materialsField = value
                    Me.RaisePropertyChanged("possible_materials")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property preisliste() As Integer
            Get
                Return Me.preislisteField
            End Get
            Set(ByVal value As Integer)
                If Not Me.preislisteField.Equals(value) Then
                    Me.preislisteField = value
                    Me.RaisePropertyChanged("preisliste")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property previewguid() As String
            Get
                Return Me.previewguidField
            End Get
            Set(ByVal value As String)
                If Not Object.ReferenceEquals(Me.previewguidField, value) Then
                    Me.previewguidField = value
                    Me.RaisePropertyChanged("previewguid")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property programm() As String
            Get
                Return Me.programmField
            End Get
            Set(ByVal value As String)
                If Not Object.ReferenceEquals(Me.programmField, value) Then
                    Me.programmField = value
                    Me.RaisePropertyChanged("programm")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property serie() As String
            Get
                Return Me.serieField
            End Get
            Set(ByVal value As String)
                If Not Object.ReferenceEquals(Me.serieField, value) Then
                    Me.serieField = value
                    Me.RaisePropertyChanged("serie")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property typ() As Integer
            Get
                Return Me.typField
            End Get
            Set(ByVal value As Integer)
                If Not Me.typField.Equals(value) Then
                    Me.typField = value
                    Me.RaisePropertyChanged("typ")
                End If
            End Set
        End Property

    End Class

End Namespace
