' Exposes the product's feature licence as one shared set of read-only flags, two strings and a
' material selection. Load fills them from a freshly created License object when the singleton
' raises its Create event. Most boolean flags come straight from Technik2d options. A few are
' derived by substring tests on option text. The allowed material types are combined into one flag
' value and wrapped in a Material.
Imports Telbetra.Framework
Imports Telbetra.Framework.Licensing

Public Class LicenseData
    Inherits Singleton(Of LicenseData)

    ''' <summary>
    ''' Backing fields for the licence flags: each stays False until Load sets it, and only the
    ''' private setters write them.
    ''' </summary>
    Private m_GrooveRebateVariant As Boolean
    Private m_SashBarCalculationTrade As Boolean
    Private m_ShutterSpecialForm As Boolean
    Private m_RollerShutterDetailProfile As Boolean
    Private m_RollerShutter As Boolean
    Private m_WindowShapeSkew As Boolean
    Private m_WindowShapeRound As Boolean
    Private m_ConstructionSafety As Boolean
    Private m_SquareOptimization As Boolean
    Private m_SquareCatalogue As Boolean
    Private m_CadInterface As Boolean
    Private m_CadDataPreparation As Boolean
    Private m_CadSketches As Boolean
    Private m_EControl As Boolean
    Private m_MaicoWin As Boolean
    Private m_FittingRebate As Boolean
    Private m_DoorLeafGenerator As Boolean
    Private m_FreeSashBars As Boolean
    Private m_DoorLeafFrame As Boolean
    ''' <summary>
    ''' Starts as String.Empty, so the getter returns an empty string rather than Nothing before
    ''' Load runs or when the option yields nothing.
    ''' </summary>
    Private m_FrontdoorPanelGenerator As String = String.Empty
    ''' <summary>
    ''' Also starts as String.Empty, and Load resets it to that value before reading, so callers can
    ''' use string methods on it without a Nothing check.
    ''' </summary>
    Private m_VersionConfiguration As String = String.Empty
    Private m_PlasticsMaterialPrices As Boolean
    Private m_PartialProduction As Boolean
    Private m_PivotWindow As Boolean
    Private m_PriceOfPricetables As Boolean

    ''' <summary>
    ''' Private, so instances come only through the Singleton base; hooking Create to Load makes the
    ''' licence values get read when the instance is created, not when a property is first read.
    ''' </summary>
    Private Sub New()
        ' this is a singelton class
        AddHandler Create, AddressOf Load
    End Sub

    Public Property GrooveRebateVariant As Boolean
        Get
            Return m_GrooveRebateVariant
        End Get
        Private Set(value As Boolean)
            m_GrooveRebateVariant = value
        End Set
    End Property

    Public Property SashBarCalculationTrade As Boolean
        Get
            Return m_SashBarCalculationTrade
        End Get
        Private Set(value As Boolean)
            m_SashBarCalculationTrade = value
        End Set
    End Property

    Public Property ShutterSpecialForm As Boolean
        Get
            Return m_ShutterSpecialForm
        End Get
        Private Set(value As Boolean)
            m_ShutterSpecialForm = value
        End Set
    End Property

    Public Property RollerShutterDetailProfile As Boolean
        Get
            Return m_RollerShutterDetailProfile
        End Get
        Private Set(value As Boolean)
            m_RollerShutterDetailProfile = value
        End Set
    End Property

    Public Property RollerShutter As Boolean
        Get
            Return m_RollerShutter
        End Get
        Private Set(value As Boolean)
            m_RollerShutter = value
        End Set
    End Property

    Public Property WindowShapeSkew As Boolean
        Get
            Return m_WindowShapeSkew
        End Get
        Private Set(value As Boolean)
            m_WindowShapeSkew = value
        End Set
    End Property

    Public Property WindowShapeRound As Boolean
        Get
            Return m_WindowShapeRound
        End Get
        Private Set(value As Boolean)
            m_WindowShapeRound = value
        End Set
    End Property

    Public Property ConstructionSafety As Boolean
        Get
            Return m_ConstructionSafety
        End Get
        Private Set(value As Boolean)
            m_ConstructionSafety = value
        End Set
    End Property

    Public Property SquareOptimization As Boolean
        Get
            Return m_SquareOptimization
        End Get
        Private Set(value As Boolean)
            m_SquareOptimization = value
        End Set
    End Property

    Public Property SquareCatalogue As Boolean
        Get
            Return m_SquareCatalogue
        End Get
        Private Set(value As Boolean)
            m_SquareCatalogue = value
        End Set
    End Property

    Public Property CadInterface As Boolean
        Get
            Return m_CadInterface
        End Get
        Private Set(value As Boolean)
            m_CadInterface = value
        End Set
    End Property

    Public Property CadDataPreparation As Boolean
        Get
            Return m_CadDataPreparation
        End Get
        Private Set(value As Boolean)
            m_CadDataPreparation = value
        End Set
    End Property

    Public Property CadSketches As Boolean
        Get
            Return m_CadSketches
        End Get
        Private Set(value As Boolean)
            m_CadSketches = value
        End Set
    End Property

    Public Property EControl As Boolean
        Get
            Return m_EControl
        End Get
        Private Set(value As Boolean)
            m_EControl = value
        End Set
    End Property

    Public Property MaicoWin As Boolean
        Get
            Return m_MaicoWin
        End Get
        Private Set(value As Boolean)
            m_MaicoWin = value
        End Set
    End Property

    Public Property FittingRebate As Boolean
        Get
            Return m_FittingRebate
        End Get
        Private Set(value As Boolean)
            m_FittingRebate = value
        End Set
    End Property

    Public Property DoorLeafGenerator As Boolean
        Get
            Return m_DoorLeafGenerator
        End Get
        Private Set(value As Boolean)
            m_DoorLeafGenerator = value
        End Set
    End Property

    Public Property FreeSashBars As Boolean
        Get
            Return m_FreeSashBars
        End Get
        Private Set(value As Boolean)
            m_FreeSashBars = value
        End Set
    End Property

    Public Property DoorLeafFrame As Boolean
        Get
            Return m_DoorLeafFrame
        End Get
        Private Set(value As Boolean)
            m_DoorLeafFrame = value
        End Set
    End Property

    Public Property FrontdoorPanelGenerator As String
        Get
            Return m_FrontdoorPanelGenerator
        End Get
        Private Set(value As String)
            m_FrontdoorPanelGenerator = value
        End Set
    End Property

    Public Property VersionConfiguration As String
        Get
            Return m_VersionConfiguration
        End Get
        Private Set(value As String)
            m_VersionConfiguration = value
        End Set
    End Property

    Public Property PlasticsMaterialPrices As Boolean
        Get
            Return m_PlasticsMaterialPrices
        End Get
        Private Set(value As Boolean)
            m_PlasticsMaterialPrices = value
        End Set
    End Property

    Public Property PartialProduction As Boolean
        Get
            Return m_PartialProduction
        End Get
        Private Set(value As Boolean)
            m_PartialProduction = value
        End Set
    End Property

    Public Property PivotWindow As Boolean
        Get
            Return m_PivotWindow
        End Get
        Private Set(value As Boolean)
            m_PivotWindow = value
        End Set
    End Property

    Public Property PriceOfPricetables As Boolean
        Get
            Return m_PriceOfPricetables
        End Get
        Private Set(value As Boolean)
            m_PriceOfPricetables = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other properties, this one has no default: it returns Nothing until Load has run.
    ''' </summary>
    Public Property Material As Material
        Get
            Return m_Material
        End Get
        Private Set(value As Material)
            ' Rejects Nothing, so once Load has assigned a Material a caller can never see it go
            ' back to Nothing.
            If (value Is Nothing) Then Throw New ArgumentNullException("value")
            m_Material = value
        End Set
    End Property
    Private m_Material As Material

    ''' <summary>
    ''' Reads every licence value in one pass over a single License.CreateNew() instance. The flags
    ''' are passed to TryGetBooleanValue and TryGetStringValue as the receiving argument. When VB
    ''' passes a property to a ByRef parameter, it writes the result back through the setter after
    ''' the call, which is how the private setters are reached here.
    ''' </summary>
    Private Sub Load(sender As Object, ars As EventArgs)

        Dim sLicense As String
        Dim sCadConfig As String
        Dim bHasMaterialTypeWood As Boolean
        Dim bHasMaterialTypeWoodAluminum As Boolean
        Dim bHasMaterialTypeAluminum As Boolean
        Dim bHasMaterialTypePlastics As Boolean
        Dim bHasMaterialTypeAluPlus As Boolean
        Dim eMaterialType As MaterialType

        Dim ocLicense As License
        ' A new License object is created on each Load, and nothing else in this class keeps it
        ' after the With block ends.
        ocLicense = License.CreateNew()
        With ocLicense
            ' The target property names do not always match the option keys: for example, the
            ' RollerShutterSpecialForm key feeds ShutterSpecialForm and the Scantling keys feed
            ' the Square properties. Check the key when changing a mapping.
            .TryGetBooleanValue(LicenseConfiguration.Technik2d.HasGrooveRebateVariant, GrooveRebateVariant)

            .TryGetBooleanValue(LicenseConfiguration.Technik2d.HasSashBarCalculationTrade, SashBarCalculationTrade)

            .TryGetBooleanValue(LicenseConfiguration.Technik2d.HasRollerShutterSpecialForm, ShutterSpecialForm)

            .TryGetBooleanValue(LicenseConfiguration.Technik2d.HasWindowShapeSkewed, WindowShapeSkew)

            .TryGetBooleanValue(LicenseConfiguration.Technik2d.HasWindowShapeRounded, WindowShapeRound)

            .TryGetBooleanValue(LicenseConfiguration.Technik2d.HasConstructionSafety, ConstructionSafety)

            .TryGetBooleanValue(LicenseConfiguration.Technik2d.HasScantlingOptimization, SquareOptimization)

            .TryGetBooleanValue(LicenseConfiguration.Technik2d.HasScantlingCatalogue, SquareCatalogue)

            .TryGetBooleanValue(LicenseConfiguration.Technik2d.HasCadInterface, CadInterface)

            .TryGetBooleanValue(LicenseConfiguration.Technik2d.HasCadSketches, CadSketches)

            .TryGetBooleanValue(LicenseConfiguration.Technik2d.HasEControl, EControl)

            .TryGetBooleanValue(LicenseConfiguration.Technik2d.HasFrontdoorLeafGenerator, DoorLeafGenerator)

            .TryGetBooleanValue(LicenseConfiguration.Technik2d.HasRollerShutterDetailProfiles, RollerShutterDetailProfile)

            .TryGetBooleanValue(LicenseConfiguration.Technik2d.FreieSprossen, FreeSashBars)

            .TryGetBooleanValue(LicenseConfiguration.Technik2d.HasDoorLeafFrame, DoorLeafFrame)

            .TryGetBooleanValue(LicenseConfiguration.Technik2d.PlasticsMaterialPrices, PlasticsMaterialPrices)

            .TryGetBooleanValue(LicenseConfiguration.Technik2d.TeilFertigung, PartialProduction)

            .TryGetBooleanValue(LicenseConfiguration.Technik2d.HasPivotWindow, PivotWindow)

            .TryGetBooleanValue(LicenseConfiguration.Technik2d.bPreis_aus_Preistabellen, PriceOfPricetables)

            ' Turns the option's collection of strings into one string with GetConcatenatedValues,
            ' so callers get a single text value rather than a list.
            FrontdoorPanelGenerator = .GetStringCollectionOption(LicenseConfiguration.Technik2d.FrontdoorPanelGenerator).GetConcatenatedValues()


            ' The roller-shutter option is read only when detail profiles are off. With detail
            ' profiles licensed, RollerShutter is not touched here and keeps its current value,
            ' which is False on a fresh instance.
            If (Not RollerShutterDetailProfile) Then
                .TryGetBooleanValue(LicenseConfiguration.Technik2d.HasRollerShutters, RollerShutter)
            End If

            ' Set to empty before the read, so the Contains tests below still run on a string if
            ' the Specials option gives no value.
            sLicense = String.Empty
            .TryGetStringValue(LicenseConfiguration.Technik2d.Specials, sLicense)

            ' String.Contains is an ordinal, case-sensitive substring test, so the marker must
            ' appear in exactly this casing, anywhere in the Specials text. A Specials value that
            ' holds both markers sets both MaicoWin and FittingRebate.
            MaicoWin = sLicense.Contains("MAICOWIN")
            FittingRebate = sLicense.Contains("BESCHLAGSFALZSONDER")

            ' Emptied before the read for the same reason as sLicense: the substring test below
            ' needs a string.
            sCadConfig = String.Empty
            .TryGetStringValue(LicenseConfiguration.Technik2d.CadDataPreparation, sCadConfig)

            ' CAD data preparation has no boolean option of its own; it is True only when the
            ' CadDataPreparation option text contains the marker in upper case.
            CadDataPreparation = sCadConfig.Contains("EMF")

            ' Holz
            bHasMaterialTypeWood = False
            ' Each local starts False, so a material option that gives no value counts as not
            ' licensed.
            .TryGetBooleanValue(LicenseConfiguration.Technik2d.HasMaterialTypeWood, bHasMaterialTypeWood)

            ' HoAlu
            bHasMaterialTypeWoodAluminum = False
            .TryGetBooleanValue(LicenseConfiguration.Technik2d.HasMaterialTypeWoodAluminum, bHasMaterialTypeWoodAluminum)

            ' Alu
            bHasMaterialTypeAluminum = False
            .TryGetBooleanValue(LicenseConfiguration.Technik2d.HasMaterialTypeAluminum, bHasMaterialTypeAluminum)

            ' Plastics
            bHasMaterialTypePlastics = False
            .TryGetBooleanValue(LicenseConfiguration.Technik2d.HasMaterialTypePlastics, bHasMaterialTypePlastics)

            ' AluPlus
            bHasMaterialTypeAluPlus = False
            .TryGetBooleanValue(LicenseConfiguration.Technik2d.HasMaterialTypeAluPlus, bHasMaterialTypeAluPlus)

            ' The material types are built up as flags. For example, if wood and aluminum are
            ' licensed, Wood is assigned first and Aluminum is OR-ed on, giving Wood Or Aluminum.
            ' If no material option is True, the value stays Unknown.
            eMaterialType = MaterialType.Unknown

            If bHasMaterialTypeWood Then
                ' Wood is assigned rather than OR-ed because it is the first type checked. Every
                ' later type is OR-ed, so the licensed types add up instead of replacing each
                ' other.
                eMaterialType = MaterialType.Wood
            End If

            If bHasMaterialTypeWoodAluminum Then
                eMaterialType = eMaterialType Or MaterialType.WoodAluminum
            End If

            If bHasMaterialTypeAluminum Then
                eMaterialType = eMaterialType Or MaterialType.Aluminum
            End If

            If bHasMaterialTypePlastics Then
                eMaterialType = eMaterialType Or MaterialType.Plastics
            End If

            If bHasMaterialTypeAluPlus Then
                eMaterialType = eMaterialType Or MaterialType.AluPlus
            End If

            ' Material is always given a new instance here, so its setter's Nothing check never
            ' fires during Load.
            Material = New Material(eMaterialType)

            ' VersionConfiguration comes from the Common section rather than Technik2d. It is set
            ' to empty first so the property is still a string if the option gives no value.
            VersionConfiguration = String.Empty
            .TryGetStringValue(LicenseConfiguration.Common.VersionConfiguration, VersionConfiguration)


        End With

    End Sub
End Class
