Option Strict On
Option Explicit On

Namespace Types

    ''' <summary>
    ''' Datenstruktur für Profilteilung.
    ''' </summary>
    Public NotInheritable Class TKKprofilteilung
        Implements ISimpleCloneable(Of TKKprofilteilung)

        ''' <summary>X-Komponente des Geradenendpunktes.</summary>
        Private m_eX As Single

        ''' <summary>Y-Komponente des Geradenendpunktes.</summary>
        Private m_eY As Single

        ''' <summary>Profilpointer auf die Profilverbindung eines Profils.</summary>
        Private m_iPtrProfil(1) As Short

        ''' <summary>
        ''' X-Komponente des Geradenendpunktes.
        ''' </summary>
        Public Property eX() As Single
            Get
                Return Me.m_eX
            End Get
            Set(ByVal Value As Single)
                Me.m_eX = Value
            End Set
        End Property

        ''' <summary>
        ''' Y-Komponente des Geradenendpunktes.
        ''' </summary>
        Public Property eY() As Single
            Get
                Return Me.m_eY
            End Get
            Set(ByVal Value As Single)
                Me.m_eY = Value
            End Set
        End Property

        ''' <summary>
        ''' Profilpointer auf die Profilverbindung eines Profils.
        ''' </summary>
        ''' <exception cref="System.ArgumentNullException">Value is Nothing</exception>
        ''' <exception cref="System.ArgumentOutOfRangeException">Value.Length and iId.Length not equal</exception>
        Public Property iPtrProfil() As Short()
            Get
                ' Returns the live array; element writes bypass the length check.
                Return Me.m_iPtrProfil
            End Get
            Set(ByVal Value As Short())
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                ElseIf Me.m_iPtrProfil.Length <> Value.Length Then
                    ' iPtrProfil is declared with (1), so exactly two elements, indices 0 and 1,
                    ' are accepted.
                    Throw New ArgumentOutOfRangeException("value")
                Else
                    Array.Copy(Value, Me.m_iPtrProfil, Value.Length)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Erstellt eine Kopie der aktuellen Instanz.
        ''' </summary>
        ''' <returns>
        ''' Neue Instanz, Kopie der aktuellen Instanz.
        ''' </returns>
        Public Function Clone() As TKKprofilteilung Implements ISimpleCloneable(Of TKKprofilteilung).Clone
            Dim res As New TKKprofilteilung
            res.eX = Me.eX
            res.eY = Me.eY
            ' Copies the two pointer values into the new instance's own array. They still index
            ' the same profile entries.
            Array.Copy(Me.iPtrProfil, res.iPtrProfil, Me.iPtrProfil.Length)

            Return res
        End Function

        Public Sub New()
            Utility.Initialize(iPtrProfil, 0S)
        End Sub

    End Class

End Namespace
