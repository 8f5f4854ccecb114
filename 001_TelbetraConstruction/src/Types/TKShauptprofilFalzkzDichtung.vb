Imports System.Runtime.InteropServices

Namespace Types
    ''' <summary>
    ''' One seal entry, as held in the 11-slot seal arrays of TKShauptprofilFalzkz. Its only array,
    ''' iPtrDicht, keeps 3 elements for its lifetime.
    ''' </summary>
    Public NotInheritable Class TKShauptprofilFalzkzDichtung
        Inherits Object
        Implements ISimpleCloneable(Of TKShauptprofilFalzkzDichtung)

#Region " Fields "
        ''' <summary>
        ''' Einstand der Dichtung
        ''' </summary>
        Public Property eEinstand As Single
        ''' <summary>
        ''' Pointer auf die Dichtungen
        ''' </summary>
        Private m_iPtrDicht As Int16() = New Int16(2) {}
        ''' <summary>
        ''' Dichtung aktiv (Beschlagdichtung)
        ''' </summary>
        Public Property bAktiv As Boolean
        ''' <summary>
        ''' Laufnummer der Dichtungszeiger (Handling in zustVG_FL, zustSP_FL)
        ''' </summary>
        Public Property iLaufNr As Int16
        ''' <summary>
        ''' Pointer auf Formel zur Einstandsberechnung (iPtrFormel)
        ''' </summary>
        Public Property yFormelNr As Byte
        ''' <summary>
        ''' Lage der Dichtung
        ''' </summary>
        Public Property yLage As Byte
        ''' <summary>
        ''' Liefer-Form, hinzugefügt 18.06.1998
        ''' </summary>
        Public Property yLieferForm As Byte

#End Region

        ''' <summary>
        ''' Standardkonstruktor der Klasse
        ''' </summary>
        Public Sub New()
            MyBase.New()

            Utility.Initialize(Me.iPtrDicht, 0S)
        End Sub

        ''' <summary>
        ''' Pointer auf die Dichtungen
        ''' </summary>
        Public Property iPtrDicht As Int16()
            Get
                Return Me.m_iPtrDicht
            End Get
            Set(value As Int16())
                ' Exactly 3 elements. They are copied, so the caller's array stays separate from
                ' this entry.
                If (value Is Nothing) Then Throw New System.ArgumentNullException("value")
                If (Me.m_iPtrDicht.Length <> value.Length) Then Throw New System.ArgumentOutOfRangeException("value")
                Array.Copy(value, Me.m_iPtrDicht, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' All other fields are value types, and iPtrDicht goes into the new instance's own array,
        ''' so the copy shares nothing with this entry.
        ''' </summary>
        Public Function Clone() As TKShauptprofilFalzkzDichtung Implements ISimpleCloneable(Of TKShauptprofilFalzkzDichtung).Clone
            Dim copy As New TKShauptprofilFalzkzDichtung
            With copy
                .eEinstand = Me.eEinstand
                Array.Copy(Me.iPtrDicht, .iPtrDicht, Me.iPtrDicht.Length)
                .bAktiv = Me.bAktiv
                .iLaufNr = Me.iLaufNr
                .yFormelNr = Me.yFormelNr
                .yLage = Me.yLage
                .yLieferForm = Me.yLieferForm
            End With
            Return copy
        End Function
    End Class
End Namespace
