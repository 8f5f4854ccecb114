' Holds twenty-eight Short counters with no behaviour beyond Clone, which copies each of them into
' a new instance. The class does not implement ITransformable, so unlike the Tsonder types it has
' no byte serialization of its own. Because every member is a value type, the clone shares nothing
' with its source.
Namespace Types
''' <summary>
''' Zähler-Datensatz in 
''' </summary>
Public NotInheritable Class TRSzaehler
    Implements ISimpleCloneable(Of TRSzaehler)

    ''' <summary>
    ''' Every property starts at 0 in a new instance, since an unset Short is zero.
    ''' </summary>
    Public Property iSys As Short
    Public Property iSysKasten As Short

    Public Property iKasten As Short
    Public Property iProfKasten As Short
    Public Property iListeProfKasten As Short
    Public Property iKastenGrzPanzer As Short

    Public Property iSysPanzer As Short
    Public Property iPanzer As Short
    Public Property iProfPanzer As Short
    Public Property iListeProfPanzer As Short

    Public Property iSysBedien As Short
    Public Property iBedienung As Short
    Public Property iArtikelBed As Short

    Public Property iAnsO As Short
    Public Property iAnsU As Short

    Public Property iLeisteH As Short
    Public Property iLeisteK As Short

    Public Property iKp As Short
    Public Property iPp As Short
    Public Property iZp As Short
    Public Property iVp As Short

    Public Property iZpZP As Short

    Public Property iZub As Short

    Public Property iZeiten As Short

    Public Property iVstTab As Short
    Public Property iVstTabZ As Short

    Public Property iAusfProf As Short
    Public Property iAusfNrZus As Short


    ''' <summary>
    ''' A property added to the class must also be added to this initializer, or the clone carries 0
    ''' for it instead of the source value.
    ''' </summary>
    Public Function Clone() As TRSzaehler Implements ISimpleCloneable(Of TRSzaehler).Clone
        Return New TRSzaehler() With _
        {
            .iSys = Me.iSys, _
            .iSysKasten = Me.iSysKasten, _
            .iKasten = Me.iKasten, _
            .iProfKasten = Me.iProfKasten, _
            .iListeProfKasten = Me.iListeProfKasten, _
            .iKastenGrzPanzer = Me.iKastenGrzPanzer, _
            .iSysPanzer = Me.iSysPanzer, _
            .iPanzer = Me.iPanzer, _
            .iProfPanzer = Me.iProfPanzer, _
            .iListeProfPanzer = Me.iListeProfPanzer, _
            .iSysBedien = Me.iSysBedien, _
            .iBedienung = Me.iBedienung, _
            .iArtikelBed = Me.iArtikelBed, _
            .iAnsO = Me.iAnsO, _
            .iAnsU = Me.iAnsU, _
            .iLeisteH = Me.iLeisteH, _
            .iLeisteK = Me.iLeisteK, _
            .iKp = Me.iKp, _
            .iPp = Me.iPp, _
            .iZp = Me.iZp, _
            .iVp = Me.iVp, _
            .iZpZP = Me.iZpZP, _
            .iZub = Me.iZub, _
            .iZeiten = Me.iZeiten, _
            .iVstTab = Me.iVstTab, _
            .iVstTabZ = Me.iVstTabZ, _
            .iAusfProf = Me.iAusfProf, _
            .iAusfNrZus = Me.iAusfNrZus _
        }
    End Function

End Class
End Namespace
