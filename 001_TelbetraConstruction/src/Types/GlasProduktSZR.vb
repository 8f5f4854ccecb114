' Holds a Single, an Int16 change counter, three strings and a two-element string array, with a
' Clone into a fresh instance. The constructor puts String.Empty into the three strings and passes
' the array to Utility.Initialize. The setters keep every string non-Nothing and keep the array at
' exactly two elements. Clone copies the scalars through the setters and gives the array contents
' to Utility.Clone with the new instance's array as the target.
Imports Telbetra.Framework.Interop

Namespace Types

    Public NotInheritable Class GlasProduktSZR
        Implements ISimpleCloneable(Of GlasProduktSZR)


        ''' <summary>
        ''' All three scalar strings begin as String.Empty, so Clone can send them through setters
        ''' that reject Nothing.
        ''' </summary>
        Public Sub New()
            Me.m_sGas = String.Empty
            Me.m_sGasBez = String.Empty
            Me.m_sPreisGrp = String.Empty
            Utility.Initialize(Me.m_sDruckText, String.Empty)
        End Sub


        Private m_eDicke As Single
        Public Property eDicke() As Single
            Get
                Return Me.m_eDicke
            End Get
            Set(ByVal value As Single)
                Me.m_eDicke = value
            End Set
        End Property

        Private m_iChanged As Int16
        Public Property iChanged() As Int16
            Get
                Return Me.m_iChanged
            End Get
            Set(ByVal value As Int16)
                Me.m_iChanged = value
            End Set
        End Property

        Private m_sGas As String
        Public Property sGas() As String
            Get
                Return Me.m_sGas
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sGas = value
            End Set
        End Property

        Private m_sGasBez As String
        Public Property sGasBez() As String
            Get
                Return Me.m_sGasBez
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sGasBez = value
            End Set
        End Property

        Private m_sPreisGrp As String
        Public Property sPreisGrp() As String
            Get
                Return Me.m_sPreisGrp
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sPreisGrp = value
            End Set
        End Property

        ''' <summary>
        ''' Two slots, indices 0 and 1. The array object is created once and kept for the instance's
        ''' lifetime.
        ''' </summary>
        Private ReadOnly m_sDruckText As String() = New String(1) {}
        Public Property sDruckText() As String()
            Get
                Return Me.m_sDruckText
            End Get
            Set(ByVal value As String())
                ' A wrong length throws ArgumentOutOfRangeException before anything is copied, so
                ' the stored elements stay as they were.
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                ElseIf (Me.m_sDruckText.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_sDruckText, value.Length)
            End Set
        End Property


        ''' <summary>
        ''' The constructor of the new instance runs before any value is copied, which gives it its
        ''' own array to fill.
        ''' </summary>
        Public Overloads Function Clone() As GlasProduktSZR Implements ISimpleCloneable(Of GlasProduktSZR).Clone
            Dim o As GlasProduktSZR = New GlasProduktSZR()
            o.eDicke = Me.eDicke
            o.iChanged = Me.iChanged
            o.sGas = Me.sGas
            o.sGasBez = Me.sGasBez
            o.sPreisGrp = Me.sPreisGrp
            ' The copy's own array is the target, so the two instances never share one array
            ' object.
            Utility.Clone(Me.sDruckText, o.sDruckText)

            Return o
        End Function
    End Class

End Namespace
