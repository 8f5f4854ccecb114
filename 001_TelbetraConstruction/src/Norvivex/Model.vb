Imports Telbetra.Construction
Imports System.Runtime.Serialization

Namespace Global.Norvivex

    ''' <summary>
    ''' A door model as exchanged with the data service. Defaults, size limits, and colour, texture
    ''' and glass groups are held as plain ids. Each setter stores a value and raises a change
    ''' notification only when the value differs from the stored one.
    ''' </summary>
    <Serializable()> _
    <DebuggerStepThrough()> _
    <System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0")> _
    <DataContract(Name:="model", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.designerModel", IsReference:=True)> _
    Public Class model
        Inherits EntityObject

        ''' <summary>
        ''' OptionalField lets binary deserialization of this Serializable type accept data that
        ''' lacks a field. The field then keeps its type default (0, False or Nothing) instead of
        ''' failing. That path writes fields directly and bypasses the setters, so it raises no
        ''' notifications.
        ''' </summary>
        <OptionalField()> Private aktivField As Boolean
        ''' <summary>
        ''' Being text, as400id reads Nothing, not a string, when incoming data omits it, so code
        ''' that calls a String method on the result must check for Nothing first.
        ''' </summary>
        <OptionalField()> Private as400idField As String
        ''' <summary>
        ''' This flag has three states: True, False and Nothing. Code reading it must handle
        ''' Nothing, for example with GetValueOrDefault.
        ''' </summary>
        <OptionalField()> Private aufsatz_beidseitigField As Boolean?
        ''' <summary>
        ''' aufsatz_einseitig is a second three-state flag kept beside aufsatz_beidseitig. No code
        ''' here stops both from being True at once, or both from being Nothing.
        ''' </summary>
        <OptionalField()> Private aufsatz_einseitigField As Boolean?
        ''' <summary>
        ''' bezeichnung and internal_bezeichnung are separate strings. Setting one never changes or
        ''' notifies the other, so a view bound to one is not told when the other changes.
        ''' </summary>
        <OptionalField()> Private bezeichnungField As String
        ''' <summary>
        ''' The guid members are held as plain String, not Guid. No format is checked on assignment,
        ''' and any text, including Nothing, is stored exactly as given.
        ''' </summary>
        <OptionalField()> Private blechaussenguidField As String
        <OptionalField()> Private blechinnenguidField As String
        ''' <summary>
        ''' The default_ ids are Long, not nullable. An unset default and one stored as 0 both read
        ''' 0, and code reading them cannot tell the two cases apart.
        ''' </summary>
        <OptionalField()> Private default_blechfarbidField As Long
        <OptionalField()> Private default_blechtexturidField As Long
        <OptionalField()> Private default_glasidField As Long
        ''' <summary>
        ''' default_height, default_weight and default_width are Integer, while the min and max
        ''' limits are Long. Comparing one with a limit widens the Integer to Long, so 2100 against
        ''' 2400 compares as 2100L with 2400L without loss.
        ''' </summary>
        <OptionalField()> Private default_heightField As Integer
        <OptionalField()> Private default_ornamentrahmenidField As Long
        <OptionalField()> Private default_rahmenfarbidField As Long
        <OptionalField()> Private default_rahmentexturidField As Long
        <OptionalField()> Private default_weightField As Integer
        <OptionalField()> Private default_widthField As Integer
        ''' <summary>
        ''' designstrukturengrid is a Long, like the id members, and starts at 0 for a new model or
        ''' when incoming data lacks it.
        ''' </summary>
        <OptionalField()> Private designstrukturengridField As Long
        ''' <summary>
        ''' einsatz is Nothing for a new model and after reading data that omits it. In those cases
        ''' .Value throws InvalidOperationException, while HasValue returns False.
        ''' </summary>
        <OptionalField()> Private einsatzField As Boolean?
        ''' <summary>
        ''' The colour group ids come as a pair, one for each suffix, and the texture group ids
        ''' further down follow the same split. Each member is stored and notified on its own.
        ''' </summary>
        <OptionalField()> Private farbengrpid_aluField As Long
        <OptionalField()> Private farbengrpid_kunststoffField As Long
        ''' <summary>
        ''' fixgrip is a plain Boolean, so unlike einsatz it has no unset state. Absent data reads
        ''' False, the same as an explicit False.
        ''' </summary>
        <OptionalField()> Private fixgripField As Boolean
        <OptionalField()> Private fixpunktField As Integer
        <OptionalField()> Private fuellungsartField As Integer
        <OptionalField()> Private geometrieField As Integer
        <OptionalField()> Private glaeser_obenField As Integer
        <OptionalField()> Private glaeser_untenField As Integer
        ''' <summary>
        ''' glasgrpid and tglasgrpid are separate Long ids with no shared code. Nothing in this
        ''' class picks one of them according to tglaeser.
        ''' </summary>
        <OptionalField()> Private glasgrpidField As Long
        <OptionalField()> Private hinweisField As String
        <OptionalField()> Private hochwaermedaemmendField As Boolean
        ''' <summary>
        ''' Being a value type, this id can never be Nothing. Absent data and an unset object both
        ''' read 0.
        ''' </summary>
        <OptionalField()> Private idField As Long
        <OptionalField()> Private indoor_designsField As Boolean
        <OptionalField()> Private innenansichtField As Boolean
        <OptionalField()> Private internal_bezeichnungField As String
        <OptionalField()> Private kzedelstahlField As Boolean
        ''' <summary>
        ''' A limit missing from incoming data reads 0, which cannot be told apart from a limit
        ''' deliberately stored as 0.
        ''' </summary>
        <OptionalField()> Private maxheightField As Long
        ''' <summary>
        ''' The aufsatz and einsatz limits sit beside the plain maxheight and maxwidth. None is
        ''' derived from another, so changing maxheight leaves all of them as they were.
        ''' </summary>
        <OptionalField()> Private maxheight_aufsatz_aluField As Long
        <OptionalField()> Private maxheight_aufsatz_kuField As Long
        <OptionalField()> Private maxheight_einsatz_aluField As Long
        <OptionalField()> Private maxwidthField As Long
        <OptionalField()> Private maxwidth_aufsatz_aluField As Long
        <OptionalField()> Private maxwidth_aufsatz_kuField As Long
        <OptionalField()> Private maxwidth_einsatz_aluField As Long
        <OptionalField()> Private memoField As String
        ''' <summary>
        ''' This field holds a whole gruppen object. Binary serialization walks fields, so the
        ''' referenced group is written along with the model rather than only as an id.
        ''' </summary>
        <OptionalField()> Private mgruppeField As gruppen
        <OptionalField()> Private mgruppeReferenceField As EntityReferenceOfgruppenZcJNHlZT
        <OptionalField()> Private minheightField As Long
        <OptionalField()> Private minwidthField As Long
        <OptionalField()> Private modellgruppeField As Long
        <OptionalField()> Private possible_materialsField As Integer
        <OptionalField()> Private preislisteField As Integer
        <OptionalField()> Private previewguidField As String
        <OptionalField()> Private profilierungField As Integer
        <OptionalField()> Private serieidField As Long
        <OptionalField()> Private sockelblecheField As Boolean
        <OptionalField()> Private sortField As String
        ''' <summary>
        ''' sort_web is nullable. In VB, a comparison such as sort_web &lt; 5 yields Nothing when
        ''' sort_web is Nothing, and an If treats that result as False.
        ''' </summary>
        <OptionalField()> Private sort_webField As Integer?
        <OptionalField()> Private stretchmodeField As Integer
        <OptionalField()> Private texturgrpid_aluField As Long
        <OptionalField()> Private texturgrpid_kunststoffField As Long
        <OptionalField()> Private tglaeserField As Boolean
        <OptionalField()> Private tglasgrpidField As Long
        ''' <summary>
        ''' The setter stores the reference it is given and makes no copy. Every model assigned the
        ''' same tuerserie instance therefore sees a change made to that series through any one of
        ''' them.
        ''' </summary>
        <OptionalField()> Private tuerserieField As tuerserie
        <OptionalField()> Private tuerserieReferenceField As EntityReferenceOftuerserieZcJNHlZT
        ''' <summary>
        ''' typ is a plain Integer with no range check. Any value, including negatives, is stored
        ''' and notified like any other change.
        ''' </summary>
        <OptionalField()> Private typField As Integer

        ''' <summary>
        ''' The data contract serializer does not call this constructor when it reads an object. Any
        ''' initialisation added here would be skipped for objects built from incoming data.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Without an explicit Name, the data member takes the property name. Renaming a property
        ''' changes the element that is written and expected. The data contract serializer assigns
        ''' data members through these setters, so a notification can fire during deserialization
        ''' whenever an incoming value differs from the type default.
        ''' </summary>
        <DataMember()> _
        Public Property aktiv() As Boolean
            Get
                ' The getter returns the field directly, with no check or side effect, so reading
                ' a property never raises a notification.
                Return aktivField
            End Get
            Set(value As Boolean)
                ' For value types Equals compares values. Setting the current value again stores
                ' nothing new and raises no notification.
                If Not aktivField.Equals(value) Then
                    ' The field is written before the notification, so a handler that reads aktiv
                    ' during the notification sees the new value. If the notification call throws,
                    ' the new value stays stored and the exception reaches the setter's caller.
                    aktivField = value
                    ' The name passed here must equal the property name exactly. With a mismatch,
                    ' anything watching the property by name is not told of the change.
                    RaisePropertyChanged("aktiv")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Without an Order value, the data contract serializer writes members in alphabetical
        ''' order of their names, after those of the base type. Moving a property within this file
        ''' does not change the output.
        ''' </summary>
        <DataMember()> _
        Public Property as400id() As String
            Get
                ' The getter hands back the stored instance itself. Assigning that result straight
                ' back to as400id therefore passes the reference check, stores nothing and raises
                ' no notification.
                Return as400idField
            End Get
            Set(value As String)
                ' The check compares string references, not contents. Assigning an equal string
                ' held in another instance still stores it and raises a notification, while
                ' assigning Nothing over Nothing raises none. Every String, object and array
                ' setter in these classes follows this rule.
                If Not Object.ReferenceEquals(as400idField, value) Then
                    as400idField = value
                    RaisePropertyChanged("as400id")
                End If
            End Set
        End Property

        ''' <summary>
        ''' With the DataMember defaults, an element missing from incoming data is accepted and the
        ''' member keeps its type default. A Nothing value is still written out, as an element
        ''' marked nil.
        ''' </summary>
        <DataMember()> _
        Public Property aufsatz_beidseitig() As Boolean?
            Get
                Return aufsatz_beidseitigField
            End Get
            Set(value As Boolean?)
                ' Nullable Equals treats two Nothing values as equal and Nothing as different from
                ' False. Switching between Nothing and False raises a notification, just as
                ' switching between True and False does.
                If Not aufsatz_beidseitigField.Equals(value) Then
                    aufsatz_beidseitigField = value
                    RaisePropertyChanged("aufsatz_beidseitig")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property aufsatz_einseitig() As Boolean?
            Get
                Return aufsatz_einseitigField
            End Get
            Set(value As Boolean?)
                If Not aufsatz_einseitigField.Equals(value) Then
                    aufsatz_einseitigField = value
                    RaisePropertyChanged("aufsatz_einseitig")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property bezeichnung() As String
            Get
                Return bezeichnungField
            End Get
            Set(value As String)
                If Not Object.ReferenceEquals(bezeichnungField, value) Then
                    bezeichnungField = value
                    RaisePropertyChanged("bezeichnung")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property blechaussenguid() As String
            Get
                Return blechaussenguidField
            End Get
            Set(value As String)
                If Not Object.ReferenceEquals(blechaussenguidField, value) Then
                    blechaussenguidField = value
                    RaisePropertyChanged("blechaussenguid")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property blechinnenguid() As String
            Get
                Return blechinnenguidField
            End Get
            Set(value As String)
                If Not Object.ReferenceEquals(blechinnenguidField, value) Then
                    blechinnenguidField = value
                    RaisePropertyChanged("blechinnenguid")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property default_blechfarbid() As Long
            Get
                Return default_blechfarbidField
            End Get
            Set(value As Long)
                ' 0 is accepted like any other id. Setting the default from 12 to 0 counts as a
                ' change and raises a notification.
                If Not default_blechfarbidField.Equals(value) Then
                    default_blechfarbidField = value
                    RaisePropertyChanged("default_blechfarbid")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property default_blechtexturid() As Long
            Get
                Return default_blechtexturidField
            End Get
            Set(value As Long)
                If Not default_blechtexturidField.Equals(value) Then
                    default_blechtexturidField = value
                    RaisePropertyChanged("default_blechtexturid")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property default_glasid() As Long
            Get
                Return default_glasidField
            End Get
            Set(value As Long)
                If Not default_glasidField.Equals(value) Then
                    default_glasidField = value
                    RaisePropertyChanged("default_glasid")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Integer caps this value at 2147483647. Converting a larger Long with CInt throws
        ''' OverflowException before the setter runs.
        ''' </summary>
        <DataMember()> _
        Public Property default_height() As Integer
            Get
                Return default_heightField
            End Get
            Set(value As Integer)
                If Not default_heightField.Equals(value) Then
                    default_heightField = value
                    RaisePropertyChanged("default_height")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property default_ornamentrahmenid() As Long
            Get
                Return default_ornamentrahmenidField
            End Get
            Set(value As Long)
                If Not default_ornamentrahmenidField.Equals(value) Then
                    default_ornamentrahmenidField = value
                    RaisePropertyChanged("default_ornamentrahmenid")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property default_rahmenfarbid() As Long
            Get
                Return default_rahmenfarbidField
            End Get
            Set(value As Long)
                If Not default_rahmenfarbidField.Equals(value) Then
                    default_rahmenfarbidField = value
                    RaisePropertyChanged("default_rahmenfarbid")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property default_rahmentexturid() As Long
            Get
                Return default_rahmentexturidField
            End Get
            Set(value As Long)
                If Not default_rahmentexturidField.Equals(value) Then
                    default_rahmentexturidField = value
                    RaisePropertyChanged("default_rahmentexturid")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property default_weight() As Integer
            Get
                Return default_weightField
            End Get
            Set(value As Integer)
                ' Zero and negative weights are stored as given, because the setter checks only
                ' for a change, not for range.
                If Not default_weightField.Equals(value) Then
                    default_weightField = value
                    RaisePropertyChanged("default_weight")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property default_width() As Integer
            Get
                Return default_widthField
            End Get
            Set(value As Integer)
                If Not default_widthField.Equals(value) Then
                    default_widthField = value
                    RaisePropertyChanged("default_width")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property designstrukturengrid() As Long
            Get
                Return designstrukturengridField
            End Get
            Set(value As Long)
                If Not designstrukturengridField.Equals(value) Then
                    designstrukturengridField = value
                    RaisePropertyChanged("designstrukturengrid")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property einsatz() As Boolean?
            Get
                Return einsatzField
            End Get
            Set(value As Boolean?)
                ' Worked sequence from a new model: setting True raises a notification; True again
                ' raises none; Nothing raises one; Nothing again raises none.
                If Not einsatzField.Equals(value) Then
                    einsatzField = value
                    RaisePropertyChanged("einsatz")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property farbengrpid_alu() As Long
            Get
                Return farbengrpid_aluField
            End Get
            Set(value As Long)
                ' A model whose data omits this group id reads 0. Setting 0 on such a model is no
                ' change and raises nothing.
                If Not farbengrpid_aluField.Equals(value) Then
                    farbengrpid_aluField = value
                    RaisePropertyChanged("farbengrpid_alu")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property farbengrpid_kunststoff() As Long
            Get
                Return farbengrpid_kunststoffField
            End Get
            Set(value As Long)
                If Not farbengrpid_kunststoffField.Equals(value) Then
                    farbengrpid_kunststoffField = value
                    RaisePropertyChanged("farbengrpid_kunststoff")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property fixgrip() As Boolean
            Get
                Return fixgripField
            End Get
            Set(value As Boolean)
                If Not fixgripField.Equals(value) Then
                    fixgripField = value
                    RaisePropertyChanged("fixgrip")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property fixpunkt() As Integer
            Get
                Return fixpunktField
            End Get
            Set(value As Integer)
                ' fixpunkt accepts any Integer. The setter compares with Equals on Integer, so
                ' only a different number raises a notification.
                If Not fixpunktField.Equals(value) Then
                    fixpunktField = value
                    RaisePropertyChanged("fixpunkt")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property fuellungsart() As Integer
            Get
                Return fuellungsartField
            End Get
            Set(value As Integer)
                ' Any Integer is stored here. Nothing in this class maps fuellungsart to a fixed
                ' set of values, so an unknown code passes through unchanged.
                If Not fuellungsartField.Equals(value) Then
                    fuellungsartField = value
                    RaisePropertyChanged("fuellungsart")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property geometrie() As Integer
            Get
                Return geometrieField
            End Get
            Set(value As Integer)
                If Not geometrieField.Equals(value) Then
                    geometrieField = value
                    RaisePropertyChanged("geometrie")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property glaeser_oben() As Integer
            Get
                Return glaeser_obenField
            End Get
            Set(value As Integer)
                ' glaeser_oben and glaeser_unten are separate Integers with no shared total.
                ' Setting one raises only its own notification.
                If Not glaeser_obenField.Equals(value) Then
                    glaeser_obenField = value
                    RaisePropertyChanged("glaeser_oben")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property glaeser_unten() As Integer
            Get
                Return glaeser_untenField
            End Get
            Set(value As Integer)
                If Not glaeser_untenField.Equals(value) Then
                    glaeser_untenField = value
                    RaisePropertyChanged("glaeser_unten")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property glasgrpid() As Long
            Get
                Return glasgrpidField
            End Get
            Set(value As Long)
                ' Replacing glasgrpid leaves default_glasid as it was. The class does not check
                ' that the default belongs to the new group.
                If Not glasgrpidField.Equals(value) Then
                    glasgrpidField = value
                    RaisePropertyChanged("glasgrpid")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property hinweis() As String
            Get
                Return hinweisField
            End Get
            Set(value As String)
                ' hinweis is stored exactly as given. The setter neither trims it nor limits its
                ' length.
                If Not Object.ReferenceEquals(hinweisField, value) Then
                    hinweisField = value
                    RaisePropertyChanged("hinweis")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property hochwaermedaemmend() As Boolean
            Get
                Return hochwaermedaemmendField
            End Get
            Set(value As Boolean)
                If Not hochwaermedaemmendField.Equals(value) Then
                    hochwaermedaemmendField = value
                    RaisePropertyChanged("hochwaermedaemmend")
                End If
            End Set
        End Property

        ''' <summary>
        ''' A model built by the empty constructor has id 0 until one is assigned. The setter
        ''' accepts 0 and negatives like any other value.
        ''' </summary>
        <DataMember()> _
        Public Property id() As Long
            Get
                Return idField
            End Get
            Set(value As Long)
                ' Under IsReference, one instance can be held by many parents. Changing its id
                ' changes it for every holder, and the notification fires once on this object.
                If Not idField.Equals(value) Then
                    idField = value
                    RaisePropertyChanged("id")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property indoor_designs() As Boolean
            Get
                Return indoor_designsField
            End Get
            Set(value As Boolean)
                ' indoor_designs is a plain Boolean that reads False when absent. Only a flip
                ' between True and False raises a notification.
                If Not indoor_designsField.Equals(value) Then
                    indoor_designsField = value
                    RaisePropertyChanged("indoor_designs")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property innenansicht() As Boolean
            Get
                Return innenansichtField
            End Get
            Set(value As Boolean)
                ' innenansicht is stored and notified independently of indoor_designs and every
                ' other flag here.
                If Not innenansichtField.Equals(value) Then
                    innenansichtField = value
                    RaisePropertyChanged("innenansicht")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property internal_bezeichnung() As String
            Get
                Return internal_bezeichnungField
            End Get
            Set(value As String)
                ' Like bezeichnung, internal_bezeichnung reads Nothing when incoming data omits it
                ' or it was never set.
                If Not Object.ReferenceEquals(internal_bezeichnungField, value) Then
                    internal_bezeichnungField = value
                    RaisePropertyChanged("internal_bezeichnung")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property kzedelstahl() As Boolean
            Get
                Return kzedelstahlField
            End Get
            Set(value As Boolean)
                ' kzedelstahl is a plain Boolean. Repeating the current value is no change and
                ' raises nothing.
                If Not kzedelstahlField.Equals(value) Then
                    kzedelstahlField = value
                    RaisePropertyChanged("kzedelstahl")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property maxheight() As Long
            Get
                Return maxheightField
            End Get
            Set(value As Long)
                ' maxheight is Long, while default_height is Integer. A maxheight above 2147483647
                ' can be stored here, but no default_height can reach it.
                If Not maxheightField.Equals(value) Then
                    maxheightField = value
                    RaisePropertyChanged("maxheight")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property maxheight_aufsatz_alu() As Long
            Get
                Return maxheight_aufsatz_aluField
            End Get
            Set(value As Long)
                ' Setting maxheight_aufsatz_alu raises only its own notification. A handler
                ' watching maxheight is not told of the change.
                If Not maxheight_aufsatz_aluField.Equals(value) Then
                    maxheight_aufsatz_aluField = value
                    RaisePropertyChanged("maxheight_aufsatz_alu")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property maxheight_aufsatz_ku() As Long
            Get
                Return maxheight_aufsatz_kuField
            End Get
            Set(value As Long)
                ' The ku and alu limits of the same kind are kept apart. Changing one never copies
                ' its value to the other.
                If Not maxheight_aufsatz_kuField.Equals(value) Then
                    maxheight_aufsatz_kuField = value
                    RaisePropertyChanged("maxheight_aufsatz_ku")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property maxheight_einsatz_alu() As Long
            Get
                Return maxheight_einsatz_aluField
            End Get
            Set(value As Long)
                If Not maxheight_einsatz_aluField.Equals(value) Then
                    maxheight_einsatz_aluField = value
                    RaisePropertyChanged("maxheight_einsatz_alu")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property maxwidth() As Long
            Get
                Return maxwidthField
            End Get
            Set(value As Long)
                ' maxwidth and minwidth are independent Longs. A change to one leaves the other
                ' untouched and notifies only its own name.
                If Not maxwidthField.Equals(value) Then
                    maxwidthField = value
                    RaisePropertyChanged("maxwidth")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property maxwidth_aufsatz_alu() As Long
            Get
                Return maxwidth_aufsatz_aluField
            End Get
            Set(value As Long)
                If Not maxwidth_aufsatz_aluField.Equals(value) Then
                    maxwidth_aufsatz_aluField = value
                    RaisePropertyChanged("maxwidth_aufsatz_alu")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property maxwidth_aufsatz_ku() As Long
            Get
                Return maxwidth_aufsatz_kuField
            End Get
            Set(value As Long)
                If Not maxwidth_aufsatz_kuField.Equals(value) Then
                    maxwidth_aufsatz_kuField = value
                    RaisePropertyChanged("maxwidth_aufsatz_ku")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property maxwidth_einsatz_alu() As Long
            Get
                Return maxwidth_einsatz_aluField
            End Get
            Set(value As Long)
                If Not maxwidth_einsatz_aluField.Equals(value) Then
                    maxwidth_einsatz_aluField = value
                    RaisePropertyChanged("maxwidth_einsatz_alu")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property memo() As String
            Get
                Return memoField
            End Get
            Set(value As String)
                ' memo is stored as given. A memo set to Nothing and one never set read the same.
                If Not Object.ReferenceEquals(memoField, value) Then
                    memoField = value
                    RaisePropertyChanged("memo")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property mgruppe() As gruppen
            Get
                Return mgruppeField
            End Get
            Set(value As gruppen)
                ' Setting mgruppe leaves modellgruppe and mgruppeReference unchanged. The three
                ' members are stored and notified independently, and nothing in this class keeps
                ' them in step.
                If Not Object.ReferenceEquals(mgruppeField, value) Then
                    mgruppeField = value
                    RaisePropertyChanged("mgruppe")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property mgruppeReference() As EntityReferenceOfgruppenZcJNHlZT
            Get
                Return mgruppeReferenceField
            End Get
            Set(value As EntityReferenceOfgruppenZcJNHlZT)
                ' Only instance identity is compared here. Assigning a new reference object raises
                ' a notification even when its contents equal those of the old one.
                If Not Object.ReferenceEquals(mgruppeReferenceField, value) Then
                    mgruppeReferenceField = value
                    RaisePropertyChanged("mgruppeReference")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The setter accepts any Long, including negatives or a minimum above maxheight. No check
        ''' ties minheight, maxheight and default_height together, and the same holds for the width
        ''' members.
        ''' </summary>
        <DataMember()> _
        Public Property minheight() As Long
            Get
                Return minheightField
            End Get
            Set(value As Long)
                ' Worked sequence: minheight from 0 to 500 raises one notification; 500 again
                ' raises none; back to 0 raises one.
                If Not minheightField.Equals(value) Then
                    minheightField = value
                    RaisePropertyChanged("minheight")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property minwidth() As Long
            Get
                Return minwidthField
            End Get
            Set(value As Long)
                If Not minwidthField.Equals(value) Then
                    minwidthField = value
                    RaisePropertyChanged("minwidth")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property modellgruppe() As Long
            Get
                Return modellgruppeField
            End Get
            Set(value As Long)
                ' Setting modellgruppe raises only "modellgruppe". The mgruppe object and its
                ' notification stay as they were.
                If Not modellgruppeField.Equals(value) Then
                    modellgruppeField = value
                    RaisePropertyChanged("modellgruppe")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property possible_materials() As Integer
            Get
                Return possible_materialsField
            End Get
            Set(value As Integer)
                ' possible_materials accepts any Integer, and the setter gives no meaning to
                ' particular values.
                If Not possible_materialsField.Equals(value) Then
                    possible_materialsField = value
                    RaisePropertyChanged("possible_materials")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property preisliste() As Integer
            Get
                Return preislisteField
            End Get
            Set(value As Integer)
                ' preisliste is a plain Integer with no range check. Absent data reads 0.
                If Not preislisteField.Equals(value) Then
                    preislisteField = value
                    RaisePropertyChanged("preisliste")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property previewguid() As String
            Get
                Return previewguidField
            End Get
            Set(value As String)
                ' previewguid is a String, so no Guid format is checked. Any text or Nothing is
                ' stored.
                If Not Object.ReferenceEquals(previewguidField, value) Then
                    previewguidField = value
                    RaisePropertyChanged("previewguid")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property profilierung() As Integer
            Get
                Return profilierungField
            End Get
            Set(value As Integer)
                ' profilierung accepts any Integer. The setter checks only whether the value
                ' differs from the stored one.
                If Not profilierungField.Equals(value) Then
                    profilierungField = value
                    RaisePropertyChanged("profilierung")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property serieid() As Long
            Get
                Return serieidField
            End Get
            Set(value As Long)
                ' Setting serieid raises only "serieid". The tuerserie object and its notification
                ' are left untouched.
                If Not serieidField.Equals(value) Then
                    serieidField = value
                    RaisePropertyChanged("serieid")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property sockelbleche() As Boolean
            Get
                Return sockelblecheField
            End Get
            Set(value As Boolean)
                If Not sockelblecheField.Equals(value) Then
                    sockelblecheField = value
                    RaisePropertyChanged("sockelbleche")
                End If
            End Set
        End Property

        ''' <summary>
        ''' sort is text, so ordinal ordering by it goes character by character: "10" comes before
        ''' "9". sort_web is a nullable Integer and orders numerically.
        ''' </summary>
        <DataMember()> _
        Public Property sort() As String
            Get
                Return sortField
            End Get
            Set(value As String)
                ' Ordering by sort must also place models whose sort is Nothing.
                ' String.CompareOrdinal ranks Nothing before any string.
                If Not Object.ReferenceEquals(sortField, value) Then
                    sortField = value
                    RaisePropertyChanged("sort")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property sort_web() As Integer?
            Get
                Return sort_webField
            End Get
            Set(value As Integer?)
                ' Worked sequence: from Nothing to 0 raises a notification; 0 to 0 raises none; 0
                ' back to Nothing raises one.
                If Not sort_webField.Equals(value) Then
                    sort_webField = value
                    RaisePropertyChanged("sort_web")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property stretchmode() As Integer
            Get
                Return stretchmodeField
            End Get
            Set(value As Integer)
                ' stretchmode accepts any Integer. Absent data reads 0.
                If Not stretchmodeField.Equals(value) Then
                    stretchmodeField = value
                    RaisePropertyChanged("stretchmode")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property texturgrpid_alu() As Long
            Get
                Return texturgrpid_aluField
            End Get
            Set(value As Long)
                ' The alu texture group id is stored apart from the kunststoff one. Setting one
                ' never notifies the other.
                If Not texturgrpid_aluField.Equals(value) Then
                    texturgrpid_aluField = value
                    RaisePropertyChanged("texturgrpid_alu")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property texturgrpid_kunststoff() As Long
            Get
                Return texturgrpid_kunststoffField
            End Get
            Set(value As Long)
                If Not texturgrpid_kunststoffField.Equals(value) Then
                    texturgrpid_kunststoffField = value
                    RaisePropertyChanged("texturgrpid_kunststoff")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property tglaeser() As Boolean
            Get
                Return tglaeserField
            End Get
            Set(value As Boolean)
                ' tglaeser is a plain Boolean. Flipping it does not clear or change tglasgrpid.
                If Not tglaeserField.Equals(value) Then
                    tglaeserField = value
                    RaisePropertyChanged("tglaeser")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property tglasgrpid() As Long
            Get
                Return tglasgrpidField
            End Get
            Set(value As Long)
                ' tglasgrpid reads 0 when absent, the same as an id deliberately stored as 0.
                If Not tglasgrpidField.Equals(value) Then
                    tglasgrpidField = value
                    RaisePropertyChanged("tglasgrpid")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property tuerserie() As tuerserie
            Get
                Return tuerserieField
            End Get
            Set(value As tuerserie)
                ' Setting tuerserie leaves serieid and tuerserieReference unchanged. Nothing in
                ' this class keeps them in step.
                If Not Object.ReferenceEquals(tuerserieField, value) Then
                    tuerserieField = value
                    RaisePropertyChanged("tuerserie")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property tuerserieReference() As EntityReferenceOftuerserieZcJNHlZT
            Get
                Return tuerserieReferenceField
            End Get
            Set(value As EntityReferenceOftuerserieZcJNHlZT)
                ' Only a different reference instance counts as a change. Editing the current
                ' instance's contents raises no notification here.
                If Not Object.ReferenceEquals(tuerserieReferenceField, value) Then
                    tuerserieReferenceField = value
                    RaisePropertyChanged("tuerserieReference")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property typ() As Integer
            Get
                Return typField
            End Get
            Set(value As Integer)
                ' Worked sequence: typ from 0 to 3 raises once; 3 again raises none.
                If Not typField.Equals(value) Then
                    typField = value
                    RaisePropertyChanged("typ")
                End If
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A model group with a name and an id. A model holds it through mgruppe. Notifications follow
    ''' the same equality rules as in model.
    ''' </summary>
    <Serializable()> _
    <DebuggerStepThrough()> _
    <System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0")> _
    <DataContract(Name:="gruppen", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.designerModel", IsReference:=True)> _
    Public Class gruppen
        Inherits EntityObject

        ''' <summary>
        ''' The group name reads Nothing for a new gruppen and when incoming data omits it.
        ''' </summary>
        <OptionalField()> Private bezeichnungField As String
        ''' <summary>
        ''' The group id reads 0 until set. Models in the same graph that share this instance all
        ''' see one id.
        ''' </summary>
        <OptionalField()> Private idField As Long

        ''' <summary>
        ''' Fields start at type defaults: Nothing for bezeichnung and 0 for id.
        ''' </summary>
        Public Sub New()
        End Sub

        <DataMember()> _
        Public Property bezeichnung() As String
            Get
                Return bezeichnungField
            End Get
            Set(value As String)
                ' Assigning the same stored instance again is no change and raises nothing.
                If Not Object.ReferenceEquals(bezeichnungField, value) Then
                    bezeichnungField = value
                    RaisePropertyChanged("bezeichnung")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property id() As Long
            Get
                Return idField
            End Get
            Set(value As Long)
                ' A gruppen built with New keeps id 0 until one is assigned. Assigning 0 then
                ' raises nothing.
                If Not idField.Equals(value) Then
                    idField = value
                    RaisePropertyChanged("id")
                End If
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A door series with its programme, held both as an object and as a nullable id. With
    ''' IsReference, one instance can be shared by many models and also listed in a programme's
    ''' tuerserien, and it remains a single object after serialization.
    ''' </summary>
    <Serializable()> _
    <DebuggerStepThrough()> _
    <System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0")> _
    <DataContract(Name:="tuerserie", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.designerModel", IsReference:=True)> _
    Public Class tuerserie
        Inherits EntityObject

        ''' <summary>
        ''' The series name reads Nothing when absent.
        ''' </summary>
        <OptionalField()> Private bezeichnungField As String
        <OptionalField()> Private idField As Long
        ''' <summary>
        ''' This field points to the programme object itself. With the programme's tuerserien
        ''' pointing back, the object graph can form a cycle, which IsReference lets the serializer
        ''' write once per object.
        ''' </summary>
        <OptionalField()> Private tuerprogrammField As tuerprogramm
        <OptionalField()> Private tuerprogrammReferenceField As EntityReferenceOftuerprogrammZcJNHlZT
        ''' <summary>
        ''' This id is nullable, so it can hold Nothing. A Long id such as model.serieid instead
        ''' reads 0 when the value is absent from incoming data or was never set.
        ''' </summary>
        <OptionalField()> Private tuerprogrammidField As Long?

        ''' <summary>
        ''' A new tuerserie has id 0, tuerprogramm Nothing and tuerprogrammid Nothing.
        ''' </summary>
        Public Sub New()
        End Sub

        <DataMember()> _
        Public Property bezeichnung() As String
            Get
                Return bezeichnungField
            End Get
            Set(value As String)
                If Not Object.ReferenceEquals(bezeichnungField, value) Then
                    bezeichnungField = value
                    RaisePropertyChanged("bezeichnung")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property id() As Long
            Get
                Return idField
            End Get
            Set(value As Long)
                ' A different id is stored and notified at once. Any tuerprogramm listing this
                ' instance sees the new id too.
                If Not idField.Equals(value) Then
                    idField = value
                    RaisePropertyChanged("id")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property tuerprogramm() As tuerprogramm
            Get
                Return tuerprogrammField
            End Get
            Set(value As tuerprogramm)
                ' Setting tuerprogramm leaves tuerprogrammid and tuerprogrammReference unchanged.
                ' These are stored and notified separately.
                If Not Object.ReferenceEquals(tuerprogrammField, value) Then
                    tuerprogrammField = value
                    RaisePropertyChanged("tuerprogramm")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property tuerprogrammReference() As EntityReferenceOftuerprogrammZcJNHlZT
            Get
                Return tuerprogrammReferenceField
            End Get
            Set(value As EntityReferenceOftuerprogrammZcJNHlZT)
                ' Replacing the programme reference leaves tuerprogramm and tuerprogrammid as they
                ' were.
                If Not Object.ReferenceEquals(tuerprogrammReferenceField, value) Then
                    tuerprogrammReferenceField = value
                    RaisePropertyChanged("tuerprogrammReference")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Assigning Nothing over Nothing raises nothing, while Nothing to any number, including 0,
        ''' counts as a change and raises a notification.
        ''' </summary>
        <DataMember()> _
        Public Property tuerprogrammid() As Long?
            Get
                Return tuerprogrammidField
            End Get
            Set(value As Long?)
                ' Worked sequence: tuerprogrammid from 7 to 7 raises nothing; 7 to 8 raises once;
                ' 8 to Nothing raises once.
                If Not tuerprogrammidField.Equals(value) Then
                    tuerprogrammidField = value
                    RaisePropertyChanged("tuerprogrammid")
                End If
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A door programme that lists its series as an array. Its setters follow the same equality
    ''' rules as the other classes here.
    ''' </summary>
    <Serializable()> _
    <DebuggerStepThrough()> _
    <System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0")> _
    <DataContract(Name:="tuerprogramm", [Namespace]:="http://schemas.datacontract.org/2004/07/DataService.designerModel", IsReference:=True)> _
    Public Class tuerprogramm
        Inherits EntityObject

        ''' <summary>
        ''' The programme name reads Nothing when absent.
        ''' </summary>
        <OptionalField()> Private bezeichnungField As String
        ''' <summary>
        ''' The programme id is a plain Long, while a series holds it as Long?. A series can
        ''' therefore record no programme, which this id cannot express.
        ''' </summary>
        <OptionalField()> Private idField As Long
        ''' <summary>
        ''' The array stays Nothing when the incoming data carries no series. With IsReference, its
        ''' elements can be the same instances whose tuerprogramm points back to this object.
        ''' </summary>
        <OptionalField()> Private tuerserienField As tuerserie()

        ''' <summary>
        ''' A new tuerprogramm starts with tuerserien Nothing, not an empty array. Code that loops
        ''' over the series must check for Nothing first.
        ''' </summary>
        Public Sub New()
        End Sub

        <DataMember()> _
        Public Property bezeichnung() As String
            Get
                Return bezeichnungField
            End Get
            Set(value As String)
                If Not Object.ReferenceEquals(bezeichnungField, value) Then
                    bezeichnungField = value
                    RaisePropertyChanged("bezeichnung")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property id() As Long
            Get
                Return idField
            End Get
            Set(value As Long)
                ' Worked sequence: id from 0 to 4 raises once; 4 again raises none.
                If Not idField.Equals(value) Then
                    idField = value
                    RaisePropertyChanged("id")
                End If
            End Set
        End Property

        <DataMember()> _
        Public Property tuerserien() As tuerserie()
            Get
                ' The getter returns the stored array itself, so element changes made through it
                ' alter this object's state without going through the setter.
                Return tuerserienField
            End Get
            Set(value As tuerserie())
                ' Only a different array instance counts as a change. Replacing or editing
                ' elements inside the current array raises no notification.
                If Not Object.ReferenceEquals(tuerserienField, value) Then
                    ' Assigning Nothing and assigning a new empty array each raise a notification.
                    ' The two states remain distinct to anyone reading tuerserien.
                    tuerserienField = value
                    RaisePropertyChanged("tuerserien")
                End If
            End Set
        End Property
    End Class

End Namespace
