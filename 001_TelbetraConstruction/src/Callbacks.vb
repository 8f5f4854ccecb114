Imports System.Runtime.CompilerServices
Imports Telbetra.Construction.Types

''' <summary>
''' Ermöglicht die Registrierung von Callback-Methoden für den Client.
''' </summary>
Public NotInheritable Class Callbacks

    ''' <summary>
    ''' Ermöglicht Zugriff auf die Informationen zur Anlage.
    ''' </summary>
    Public Delegate Sub HSRO_Status_SystemdatenCallback(ByVal BS0prs() As Tprs)
    ''' <summary>
    ''' Every slot is Nothing until the host registers a delegate, so callers must check for
    ''' Nothing before invoking.
    ''' </summary>
    Private Shared s_HSRO_Status_Systemdaten As HSRO_Status_SystemdatenCallback


    ''' <summary>
    ''' Handlers of this parameterless Sub type get no input and return nothing, so they can only
    ''' act on state they reach themselves.
    ''' </summary>
    Public Delegate Sub ALLG_StatusDateiEnablenCallback()
    ''' <summary>
    ''' Like the other slots, this field is only written through the ALLG_StatusDateiEnablen
    ''' property setter, so it stays Nothing until that setter runs once with a handler.
    ''' </summary>
    Private Shared s_ALLG_StatusDateiEnablen As ALLG_StatusDateiEnablenCallback


    ''' <summary>
    ''' ptEingabe is passed by reference, so the handler can change or replace the caller's
    ''' structure.
    ''' </summary>
    Public Delegate Sub ESP_PflickenBeiLoeschenCallback(ByVal piIdxBen As Short,
                                                        ByVal piSprFeldNr As Short,
                                                        ByRef ptEingabe As SprossenEingabe)
    Private Shared s_ESP_PflickenBeiLoeschen As ESP_PflickenBeiLoeschenCallback

    ''' <summary>
    ''' The Boolean comes only from the registered handler; this class supplies no default False, so
    ''' invoking the getter's Nothing result before registration raises NullReferenceException
    ''' instead.
    ''' </summary>
    Public Delegate Function Modul_InitialisiertCallback(ByVal piProgrammTeil As Short) As Boolean
    ''' <summary>
    ''' Read and written only through Modul_Initialisiert; a second registration replaces the first
    ''' rather than combining with it.
    ''' </summary>
    Private Shared s_Modul_Initialisiert As Modul_InitialisiertCallback

    ''' <summary>
    ''' Same pattern as Modul_InitialisiertCallback, but without arguments: the handler alone
    ''' decides the Boolean result.
    ''' </summary>
    Public Delegate Function ESP_BemassungAktivCallback() As Boolean
    Private Shared s_ESP_BemassungAktiv As ESP_BemassungAktivCallback

    ''' <summary>
    ''' Besides the Short result, the handler reports back through the three ByRef arguments. On
    ''' entry they hold whatever the caller passed.
    ''' </summary>
    Public Delegate Function UEB_Spiegeln_AbgleichGlasFuPtrCallback(ByVal piGlasNr As Short,
                                                                    ByVal piFuPtr As Short,
                                                                    ByRef piLieferArt As Short,
                                                                    ByRef piLieferArtGll As Short,
                                                                    ByRef pbHatTuerFuellung As Boolean) As Short
    ''' <summary>
    ''' For a combined delegate, every method gets the same ByRef storage, so each one starts from
    ''' the values the previous method left in piLieferArt, piLieferArtGll and pbHatTuerFuellung.
    ''' </summary>
    Private Shared s_UEB_Spiegeln_AbgleichGlasFuPtr As UEB_Spiegeln_AbgleichGlasFuPtrCallback

    ''' <summary>
    ''' piIdx is ByVal, so the handler can read the index but cannot change the caller's variable.
    ''' </summary>
    Public Delegate Sub UEB_Spiegeln_SprFelderAbgleichenCallback(ByVal piIdx As Short)
    Private Shared s_UEB_Spiegeln_SprFelderAbgleichen As UEB_Spiegeln_SprFelderAbgleichenCallback

    ''' <summary>
    ''' Both Short arguments are ByVal; unlike UEB_Spiegeln_AbgleichGlasFuPtrCallback, nothing flows
    ''' back to the caller through them.
    ''' </summary>
    Public Delegate Sub UEB_Spiegeln_SprBenutzerUmsetzenCallback(ByVal piIdx As Short,
                                                                 ByVal piFehler As Short)
    Private Shared s_UEB_Spiegeln_SprBenutzerUmsetzen As UEB_Spiegeln_SprBenutzerUmsetzenCallback

    ''' <summary>
    ''' Parameterless; the handler is told only that the call happened.
    ''' </summary>
    Public Delegate Sub Anzeige_ErfErrCallback()
    Private Shared s_Anzeige_ErfErr As Anzeige_ErfErrCallback

    ''' <summary>
    ''' Same shape as Anzeige_ErfErrCallback; the two slots are separate, so registering one leaves
    ''' the other Nothing.
    ''' </summary>
    Public Delegate Sub Anzeige_ErfHinwCallback()
    Private Shared s_Anzeige_ErfHinw As Anzeige_ErfHinwCallback

    ''' <summary>
    ''' As with HSRO_Status_Systemdaten, the array is passed as a reference, so element changes
    ''' made by the handler reach the caller.
    ''' </summary>
    Public Delegate Sub AUFT_BerechtigungenCallback(ByVal ptPosGrunddaten() As UMPosGrunddaten)
    Private Shared s_AUFT_Berechtigungen As AUFT_BerechtigungenCallback

    ''' <summary>
    ''' All ten parameters are ByVal, so assigning to any of them inside the handler never changes
    ''' the caller's variables.
    ''' </summary>
    Public Delegate Sub GFP_LinieBogenKreisCallback(ByVal piAktion As Short,
                                                    ByVal piLinienArt As Short,
                                                    ByVal psTypp As String,
                                                    ByVal piBogPtr As Short,
                                                    ByVal ptKoord As echtkoord,
                                                    ByVal peAbzug As Single,
                                                    ByVal pbLoeschen As Boolean,
                                                    ByVal pbAspect As Boolean,
                                                    ByVal peAspect As Single,
                                                    ByVal pbZweiteLaengsseite As Boolean)
    ''' <summary>
    ''' Reached only through the GFP_LinieBogenKreis property.
    ''' </summary>
    Private Shared s_GFP_LinieBogenKreis As GFP_LinieBogenKreisCallback

    Public Delegate Sub ErsetzeAltF4Callback()
    ''' <summary>
    ''' Parameterless Sub slot, held the same way as the others.
    ''' </summary>
    Private Shared s_ErsetzeAltF4 As ErsetzeAltF4Callback

    ''' <summary>
    ''' This class only stores the delegate and never touches the returned IntPtr.
    ''' </summary>
    Public Delegate Function AddErrorHandlerCookieCallback(ByVal pbCollect As Boolean,
                                                           ByVal pbSilent As Boolean) As IntPtr
    Private Shared s_AddErrorHandlerCookie As AddErrorHandlerCookieCallback

    ''' <summary>
    ''' Its parameter type matches AddErrorHandlerCookieCallback's return type, so a value from one
    ''' can be passed to the other; this class never links the two.
    ''' </summary>
    Public Delegate Sub RemoveErrorHandlerCookieCallback(ByVal ptNativePtr As IntPtr)
    Private Shared s_RemoveErrorHandlerCookie As RemoveErrorHandlerCookieCallback

    ''' <summary>
    ''' piWert has no ByVal or ByRef keyword, so it is passed ByVal, which is the Visual Basic
    ''' default.
    ''' </summary>
    Public Delegate Sub ProgressSetzenCallback(piWert As Short)
    ''' <summary>
    ''' Holds the ProgressSetzen handler; only the property below writes it.
    ''' </summary>
    Private Shared s_ProgressSetzen As ProgressSetzenCallback

    ''' <summary>
    ''' No instances exist, so all registrations are shared fields, one per AppDomain. A later
    ''' assignment replaces the earlier delegate.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Written without the empty parentheses the other properties use; both forms declare the same
    ''' parameterless shared property.
    ''' </summary>
    Public Shared Property ALLG_StatusDateiEnablen As ALLG_StatusDateiEnablenCallback
        Get
            ' Returns Nothing until a handler has been set once.
            Return s_ALLG_StatusDateiEnablen
        End Get
        Set(value As ALLG_StatusDateiEnablenCallback)
            ' A registration can be replaced but never cleared, because Nothing is rejected
            ' here and in every other setter.
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' No lock is taken. A delegate reference is written in one step, so readers see
            ' either the old handler or the new one.
            s_ALLG_StatusDateiEnablen = value
        End Set
    End Property

    Public Shared Property ESP_PflickenBeiLoeschen() As ESP_PflickenBeiLoeschenCallback
        Get
            ' The ByRef ptEingabe of this delegate stays the caller's own storage when the
            ' returned delegate is invoked.
            Return s_ESP_PflickenBeiLoeschen
        End Get
        Set(ByVal value As ESP_PflickenBeiLoeschenCallback)
            ' The check runs before the assignment, so a rejected Nothing leaves the previously
            ' registered handler in place.
            If value Is Nothing Then Throw New ArgumentNullException("value")
            s_ESP_PflickenBeiLoeschen = value
        End Set
    End Property

    Public Shared Property HSRO_Status_Systemdaten() As HSRO_Status_SystemdatenCallback
        Get
            ' Invoking the returned delegate passes the caller's array object to the handler as
            ' is.
            Return s_HSRO_Status_Systemdaten
        End Get
        Set(ByVal value As HSRO_Status_SystemdatenCallback)
            ' Nothing is refused here just as in the other setters.
            If value Is Nothing Then Throw New ArgumentNullException("value")
            s_HSRO_Status_Systemdaten = value
        End Set
    End Property

    Public Shared Property Modul_Initialisiert() As Modul_InitialisiertCallback
        Get
            ' Returns the delegate itself. Invoking it runs every method combined into it, and
            ' for a function the last method's return value is the result.
            Return s_Modul_Initialisiert
        End Get
        Set(ByVal value As Modul_InitialisiertCallback)
            ' A multicast delegate built with Delegate.Combine passes this check; the later getter
            ' then returns the combined delegate.
            If value Is Nothing Then Throw New ArgumentNullException("value")
            s_Modul_Initialisiert = value
        End Set
    End Property

    Public Shared Property ESP_BemassungAktiv() As ESP_BemassungAktivCallback
        Get
            ' Gives Nothing before registration, not False.
            Return s_ESP_BemassungAktiv
        End Get
        Set(ByVal value As ESP_BemassungAktivCallback)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            s_ESP_BemassungAktiv = value
        End Set
    End Property

    Public Shared Property UEB_Spiegeln_SprBenutzerUmsetzen() As UEB_Spiegeln_SprBenutzerUmsetzenCallback
        Get
            ' Until a handler is set, this getter gives Nothing, as every other getter does.
            Return s_UEB_Spiegeln_SprBenutzerUmsetzen
        End Get
        Set(ByVal value As UEB_Spiegeln_SprBenutzerUmsetzenCallback)
            ' Same guard as every other setter.
            If value Is Nothing Then Throw New ArgumentNullException("value")
            s_UEB_Spiegeln_SprBenutzerUmsetzen = value
        End Set
    End Property

    Public Shared Property UEB_Spiegeln_SprFelderAbgleichen() As UEB_Spiegeln_SprFelderAbgleichenCallback
        Get
            ' Returns whatever delegate was last stored.
            Return s_UEB_Spiegeln_SprFelderAbgleichen
        End Get
        Set(ByVal value As UEB_Spiegeln_SprFelderAbgleichenCallback)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            s_UEB_Spiegeln_SprFelderAbgleichen = value
        End Set
    End Property

    ''' <summary>
    ''' Invoking the returned delegate lets the handler write back through its three ByRef
    ''' arguments.
    ''' </summary>
    Public Shared Property UEB_Spiegeln_AbgleichGlasFuPtr() As UEB_Spiegeln_AbgleichGlasFuPtrCallback
        Get
            Return s_UEB_Spiegeln_AbgleichGlasFuPtr
        End Get
        Set(ByVal value As UEB_Spiegeln_AbgleichGlasFuPtrCallback)
            ' A failed set throws ArgumentNullException and keeps the old handler.
            If value Is Nothing Then Throw New ArgumentNullException("value")
            s_UEB_Spiegeln_AbgleichGlasFuPtr = value
        End Set
    End Property

    Public Shared Property Anzeige_ErfErr() As Anzeige_ErfErrCallback
        Get
            ' Anzeige_ErfErr and Anzeige_ErfHinw are read independently; one being set says
            ' nothing about the other.
            Return s_Anzeige_ErfErr
        End Get
        Set(ByVal value As Anzeige_ErfErrCallback)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            s_Anzeige_ErfErr = value
        End Set
    End Property

    ''' <summary>
    ''' Works like Anzeige_ErfErr but stores its handler in a separate field.
    ''' </summary>
    Public Shared Property Anzeige_ErfHinw() As Anzeige_ErfHinwCallback
        Get
            Return s_Anzeige_ErfHinw
        End Get
        Set(ByVal value As Anzeige_ErfHinwCallback)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            s_Anzeige_ErfHinw = value
        End Set
    End Property

    ''' <summary>
    ''' The handler gets the caller's array itself, as described on the delegate.
    ''' </summary>
    Public Shared Property AUFT_Berechtigungen() As AUFT_BerechtigungenCallback
        Get
            Return s_AUFT_Berechtigungen
        End Get
        Set(ByVal value As AUFT_BerechtigungenCallback)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            s_AUFT_Berechtigungen = value
        End Set
    End Property

    ''' <summary>
    ''' The getter gives back the stored delegate; the ten ByVal arguments are supplied by whoever
    ''' invokes it.
    ''' </summary>
    Public Shared Property GFP_LinieBogenKreis() As GFP_LinieBogenKreisCallback
        Get
            ' Nothing until registered.
            Return s_GFP_LinieBogenKreis
        End Get
        Set(ByVal value As GFP_LinieBogenKreisCallback)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            s_GFP_LinieBogenKreis = value
        End Set
    End Property

    ''' <summary>
    ''' Parameterless handler; the property adds nothing beyond storing and returning it.
    ''' </summary>
    Public Shared Property ErsetzeAltF4() As ErsetzeAltF4Callback
        Get
            Return s_ErsetzeAltF4
        End Get
        Set(ByVal value As ErsetzeAltF4Callback)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            s_ErsetzeAltF4 = value
        End Set
    End Property

    ''' <summary>
    ''' Registration only; creating and releasing the IntPtr is left entirely to the registered
    ''' handlers.
    ''' </summary>
    Public Shared Property AddErrorHandlerCookie() As AddErrorHandlerCookieCallback
        Get
            Return s_AddErrorHandlerCookie
        End Get
        Set(ByVal value As AddErrorHandlerCookieCallback)
            ' Refuses Nothing like the other setters; RemoveErrorHandlerCookie is checked
            ' separately, so either may be set without the other.
            If value Is Nothing Then Throw New ArgumentNullException("value")
            s_AddErrorHandlerCookie = value
        End Set
    End Property

    ''' <summary>
    ''' Independent of AddErrorHandlerCookie: setting one does not require or check the other.
    ''' </summary>
    Public Shared Property RemoveErrorHandlerCookie() As RemoveErrorHandlerCookieCallback
        Get
            Return s_RemoveErrorHandlerCookie
        End Get
        Set(ByVal value As RemoveErrorHandlerCookieCallback)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            s_RemoveErrorHandlerCookie = value
        End Set
    End Property

    ''' <summary>
    ''' The last property follows the same get/set pattern: the getter may give Nothing, and the
    ''' setter rejects Nothing and replaces any earlier handler.
    ''' </summary>
    Public Shared Property ProgressSetzen() As ProgressSetzenCallback
        Get
            Return s_ProgressSetzen
        End Get
        Set(ByVal value As ProgressSetzenCallback)
            ' As everywhere in this class, Nothing raises ArgumentNullException before the field
            ' is touched.
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' A single reference write; invocations already running keep using the delegate they
            ' read earlier.
            s_ProgressSetzen = value
        End Set
    End Property
End Class
