' Holds seven Double values, a five-element Double array, an Int32 and a string, and Clone copies
' them into a new instance. The constructor sets the string to String.Empty and passes the array
' to Utility.Initialize with 0.0. The setters keep the string non-Nothing and the array at five
' elements. Clone assigns each scalar and copies the array element by element into the new
' object's own array.
Imports Telbetra.Framework.Interop

Namespace Types

    Public NotInheritable Class GlasProduktTechnischeWerte
        Implements ISimpleCloneable(Of GlasProduktTechnischeWerte)


        ''' <summary>
        ''' 0.0 without a suffix is a Double literal, which matches the element type of m_dPsi.
        ''' </summary>
        Sub New()
            Me.m_sWS = String.Empty
            Utility.Initialize(Me.m_dPsi, 0.0)
        End Sub


        Private m_dUG As Double
        Public Property dUG() As Double
            Get
                Return Me.m_dUG
            End Get
            Set(ByVal value As Double)
                Me.m_dUG = value
            End Set
        End Property

        Private m_dG As Double
        Public Property dG() As Double
            Get
                Return Me.m_dG
            End Get
            Set(ByVal value As Double)
                Me.m_dG = value
            End Set
        End Property

        Private m_dSC As Double
        Public Property dSC() As Double
            Get
                Return Me.m_dSC
            End Get
            Set(ByVal value As Double)
                Me.m_dSC = value
            End Set
        End Property

        Private m_dTL As Double
        Public Property dTL() As Double
            Get
                Return Me.m_dTL
            End Get
            Set(ByVal value As Double)
                Me.m_dTL = value
            End Set
        End Property

        Private m_dRL As Double
        Public Property dRL() As Double
            Get
                Return Me.m_dRL
            End Get
            Set(ByVal value As Double)
                Me.m_dRL = value
            End Set
        End Property

        Private m_dRA As Double
        Public Property dRA() As Double
            Get
                Return Me.m_dRA
            End Get
            Set(ByVal value As Double)
                Me.m_dRA = value
            End Set
        End Property

        Private m_dRW As Double
        Public Property dRW() As Double
            Get
                Return Me.m_dRW
            End Get
            Set(ByVal value As Double)
                Me.m_dRW = value
            End Set
        End Property

        ''' <summary>
        ''' New Double(4) {} gives five elements, indices 0 to 4. The getter returns the live array,
        ''' so dPsi(2) = x writes straight into this object.
        ''' </summary>
        Private ReadOnly m_dPsi As Double() = New Double(4) {}
        Public Property dPsi() As Double()
            Get
                Return Me.m_dPsi
            End Get
            Set(ByVal value As Double())
                ' A value of four or six elements throws ArgumentOutOfRangeException. A
                ' five-element value is copied in, and the array object stays the same.
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                ElseIf (Me.m_dPsi.Length <> value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                Array.Copy(value, Me.m_dPsi, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Int32, unlike the Int16 counters in the other classes, so it holds values up to
        ''' 2147483647.
        ''' </summary>
        Private m_iWS As Int32
        Public Property iWS() As Int32
            Get
                Return Me.m_iWS
            End Get
            Set(ByVal value As Int32)
                Me.m_iWS = value
            End Set
        End Property

        ''' <summary>
        ''' Starts as String.Empty and its setter refuses Nothing, so reading sWS never gives
        ''' Nothing.
        ''' </summary>
        Private m_sWS As String
        Public Property sWS() As String
            Get
                Return Me.m_sWS
            End Get
            Set(ByVal value As String)
                If (value Is Nothing) Then
                    Throw New ArgumentNullException("value")
                End If

                Me.m_sWS = value
            End Set
        End Property


        ''' <summary>
        ''' The new instance is built first, so it owns a five-element dPsi array before the copy
        ''' starts.
        ''' </summary>
        Public Overloads Function Clone() As GlasProduktTechnischeWerte Implements ISimpleCloneable(Of GlasProduktTechnischeWerte).Clone
            Dim o As GlasProduktTechnischeWerte = New GlasProduktTechnischeWerte()
            o.dUG = Me.dUG
            o.dG = Me.dG
            o.dSC = Me.dSC
            o.dTL = Me.dTL
            o.dRL = Me.dRL
            o.dRA = Me.dRA
            o.dRW = Me.dRW
            ' The elements are Doubles, so after this copy the two instances hold separate values
            ' and neither one's changes reach the other.
            Array.Copy(Me.dPsi, o.dPsi, Me.dPsi.Length)
            o.iWS = Me.iWS
            o.sWS = Me.sWS

            Return o
        End Function
    End Class
End Namespace
