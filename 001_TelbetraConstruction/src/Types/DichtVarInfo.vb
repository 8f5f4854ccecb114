' Holds four Short values, two fixed two-element Short arrays, a flag, a Byte and a text, and
' supports cloning but has no byte form. The array properties copy values into arrays the object
' owns, so their length and identity never change and each clone gets arrays of its own.
Namespace Types

    Public NotInheritable Class DichtVarInfo
        Implements ISimpleCloneable(Of DichtVarInfo)

        ''' <summary>
        ''' Passes both arrays to Initialize with a zero Short. The arrays already exist here,
        ''' because the field initializers run before this body.
        ''' </summary>
        Public Sub New()
            Initialize(iAnzEA, CShort(0))
            Initialize(iPtrEA, CShort(0))
        End Sub

        Public Property iLfdNr As Short

        Public Property iAusfNr As Short

        Public Property iStdPtr As Short

        Public Property iDichtPtr As Short

        ''' <summary>
        ''' New Short(1) gives two elements, indexes 0 and 1, because VB takes the upper bound
        ''' rather than the count.
        ''' </summary>
        Private m_iAnzEA As Short() = New Short(1) {}
        Public Property iAnzEA As Short()
            Get
                Return m_iAnzEA
            End Get

            Set(ByVal value As Short())
                If value Is Nothing Then
                    Throw New ArgumentNullException(NameOf(value))
                End If

                ' The length must match exactly. For example, a three-element array throws here,
                ' while a two-element array is copied element by element into the existing one, so
                ' a reference obtained earlier from the getter sees the new values.
                If m_iAnzEA.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException(NameOf(value))
                End If
                Array.Copy(value, m_iAnzEA, value.Length)
            End Set
        End Property

        Private m_iPtrEA As Short() = New Short(1) {}
        Public Property iPtrEA As Short()
            Get
                Return m_iPtrEA
            End Get

            Set(ByVal value As Short())
                If value Is Nothing Then
                    Throw New ArgumentNullException(NameOf(value))
                End If

                If m_iPtrEA.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException(NameOf(value))
                End If
                Array.Copy(value, m_iPtrEA, value.Length)
            End Set
        End Property

        Public Property bKeineGedrehteAusf As Boolean

        Public Property yLage As Byte

        Private m_sProfArt As String = String.Empty
        Public Property sProfArt As String
            Get
                Return m_sProfArt
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then
                    Throw New ArgumentNullException(NameOf(value))
                End If
                m_sProfArt = value
            End Set
        End Property

        Public Function Clone() As DichtVarInfo Implements ISimpleCloneable(Of DichtVarInfo).Clone
            Dim result As New DichtVarInfo()
            result.iLfdNr = iLfdNr
            result.iAusfNr = iAusfNr
            result.iStdPtr = iStdPtr
            result.iDichtPtr = iDichtPtr
            ' Copies into the array the new instance created for itself, rather than assigning a
            ' reference, so the source and the copy never share an array.
            Array.Copy(iAnzEA, result.iAnzEA, iAnzEA.Length)
            Array.Copy(iPtrEA, result.iPtrEA, iPtrEA.Length)
            result.bKeineGedrehteAusf = bKeineGedrehteAusf
            result.yLage = yLage
            result.sProfArt = sProfArt
            Return result
        End Function

    End Class

End Namespace
