' Holds one UmLesen__RolladenLeiste record as fourteen field objects plus a 13-element sFrei
' array, and converts it to and from a byte array. Serialize writes all fifteen entries into an
' ArchiveStream whose capacity comes from SizeOf, and Deserialize reads them back. Serialize,
' Deserialize, SizeOf and Clone all walk the fields in declaration order, so adding or moving a
' field means editing all four lists the same way. The setters reject Nothing, keeping every field
' non-null so these methods need no checks. The sFrei setter copies into the existing array rather
' than replacing it.
Option Strict On
Option Explicit On
Option Infer Off


Imports Telbetra.Framework.IO
Imports Telbetra.Framework.Utility
Imports Telbetra.Construction.Types

Namespace Types

    ''' <summary>
    ''' Klasse für UmLesen__RolladenLeiste-Datensätze
    ''' </summary>
    Public NotInheritable Class UmLesenRolladenLeiste
        Implements ISimpleCloneable(Of UmLesenRolladenLeiste), ITransformable

#Region "Felder"

        ''' <summary>
        ''' Each field is created on construction, so a new instance can be serialized or cloned
        ''' straight away. Because the setters refuse Nothing, no field ever becomes Nothing.
        ''' </summary>
        Private m_sSchluessel As New Byte24()
        Private m_sBez As New Byte30()
        Private m_sLieferant As New Byte15()
        Private m_sSkizzenbereich As New Byte2S()
        Private m_sSkizze As New Byte8S()
        Private m_sBreite As New Byte5()
        Private m_sStaerke As New Byte5()
        Private m_sNutbreite As New Byte5()
        Private m_sNuttiefe As New Byte5()
        Private m_sNippel As New Byte5()
        Private m_sMechAbw As New Byte5()
        Private m_sTechAbw As New Byte5()
        Private m_sKgLfm As New Byte7()
        Private m_sSchnittMenge As New Byte5()
        ''' <summary>
        ''' m_sFrei(12) declares indices 0 to 12, giving 13 elements, one more than the upper bound
        ''' written in the declaration.
        ''' </summary>
        Private m_sFrei(12) As Byte1

        ''' <summary>
        ''' Reported to ITransformable callers by the Version property; Serialize does not write it
        ''' into the bytes.
        ''' </summary>
        Private Const s_Version As Integer = 1

#End Region

#Region "Konstruktoren"

        Public Sub New()
            ' The byte constructor runs this too, so the sFrei elements exist before Deserialize
            ' fills them.
            Utility.Initialize(Of Byte1)(sFrei)
        End Sub

        Public Sub New(ByVal transformation() As Byte)
            Me.New()
            ' An exception thrown while reading leaves the constructor, so the caller never
            ' receives a partly filled instance.
            Deserialize(transformation)
        End Sub

#End Region

#Region "Eigenschaften"

        Public Property sSchluessel() As Byte24
            Get
                Return m_sSchluessel
            End Get
            Set

                ' The same null check guards each single-object setter below. The setter stores
                ' the passed object itself as the field, so the record and the caller then hold
                ' the same object.
                If value Is Nothing Then
                    Throw New System.ArgumentNullException("value")
                End If


                m_sSchluessel = value
            End Set
        End Property

        Public Property sBez() As Byte30
            Get
                Return m_sBez
            End Get
            Set

                If value Is Nothing Then
                    Throw New System.ArgumentNullException("value")
                End If


                m_sBez = value
            End Set
        End Property

        Public Property sLieferant() As Byte15
            Get
                Return m_sLieferant
            End Get
            Set

                If value Is Nothing Then
                    Throw New System.ArgumentNullException("value")
                End If


                m_sLieferant = value
            End Set
        End Property

        Public Property sSkizzenbereich() As Byte2S
            Get
                Return m_sSkizzenbereich
            End Get
            Set

                If value Is Nothing Then
                    Throw New System.ArgumentNullException("value")
                End If


                m_sSkizzenbereich = value
            End Set
        End Property

        Public Property sSkizze() As Byte8S
            Get
                Return m_sSkizze
            End Get
            Set

                If value Is Nothing Then
                    Throw New System.ArgumentNullException("value")
                End If


                m_sSkizze = value
            End Set
        End Property

        Public Property sBreite() As Byte5
            Get
                Return m_sBreite
            End Get
            Set

                If value Is Nothing Then
                    Throw New System.ArgumentNullException("value")
                End If


                m_sBreite = value
            End Set
        End Property

        Public Property sStaerke() As Byte5
            Get
                Return m_sStaerke
            End Get
            Set

                If value Is Nothing Then
                    Throw New System.ArgumentNullException("value")
                End If


                m_sStaerke = value
            End Set
        End Property

        Public Property sNutbreite() As Byte5
            Get
                Return m_sNutbreite
            End Get
            Set

                If value Is Nothing Then
                    Throw New System.ArgumentNullException("value")
                End If


                m_sNutbreite = value
            End Set
        End Property

        Public Property sNuttiefe() As Byte5
            Get
                Return m_sNuttiefe
            End Get
            Set

                If value Is Nothing Then
                    Throw New System.ArgumentNullException("value")
                End If


                m_sNuttiefe = value
            End Set
        End Property

        Public Property sNippel() As Byte5
            Get
                Return m_sNippel
            End Get
            Set

                If value Is Nothing Then
                    Throw New System.ArgumentNullException("value")
                End If


                m_sNippel = value
            End Set
        End Property

        Public Property sMechAbw() As Byte5
            Get
                Return m_sMechAbw
            End Get
            Set

                If value Is Nothing Then
                    Throw New System.ArgumentNullException("value")
                End If


                m_sMechAbw = value
            End Set
        End Property

        Public Property sTechAbw() As Byte5
            Get
                Return m_sTechAbw
            End Get
            Set

                If value Is Nothing Then
                    Throw New System.ArgumentNullException("value")
                End If


                m_sTechAbw = value
            End Set
        End Property

        Public Property sKgLfm() As Byte7
            Get
                Return m_sKgLfm
            End Get
            Set

                If value Is Nothing Then
                    Throw New System.ArgumentNullException("value")
                End If


                m_sKgLfm = value
            End Set
        End Property

        Public Property sSchnittMenge() As Byte5
            Get
                Return m_sSchnittMenge
            End Get
            Set

                If value Is Nothing Then
                    Throw New System.ArgumentNullException("value")
                End If


                m_sSchnittMenge = value
            End Set
        End Property

        Public Property sFrei() As Byte1()
            Get
                Return m_sFrei
            End Get
            Set

                If value Is Nothing Then
                    Throw New System.ArgumentNullException("value")
                End If

                ' The array keeps its 13 elements for the life of the object. A caller's array
                ' must have exactly 13, so 12 or 14 throws ArgumentOutOfRangeException before
                ' anything is copied.
                If m_sFrei.Length <> value.Length Then
                    Throw New System.ArgumentOutOfRangeException("value")
                End If

                ' Copies into the existing array instead of assigning it, which is why Deserialize
                ' and Clone can rely on the array set up by the constructor.
                System.Array.Copy(value, m_sFrei, value.Length)
            End Set
        End Property

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

#End Region

#Region "Methoden"

        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim inStream As New ArchiveStream(transformation)

            Try
                ' Fields are read strictly in the order Serialize writes them. A mismatch between
                ' the two lists would shift every later field onto bytes meant for another.
                Utility.Deserialize(inStream, sSchluessel)
                Utility.Deserialize(inStream, sBez)
                Utility.Deserialize(inStream, sLieferant)
                Utility.Deserialize(inStream, sSkizzenbereich)
                Utility.Deserialize(inStream, sSkizze)
                Utility.Deserialize(inStream, sBreite)
                Utility.Deserialize(inStream, sStaerke)
                Utility.Deserialize(inStream, sNutbreite)
                Utility.Deserialize(inStream, sNuttiefe)
                Utility.Deserialize(inStream, sNippel)
                Utility.Deserialize(inStream, sMechAbw)
                Utility.Deserialize(inStream, sTechAbw)
                Utility.Deserialize(inStream, sKgLfm)
                Utility.Deserialize(inStream, sSchnittMenge)
                ' sFrei is read last, matching its place at the end of Serialize and SizeOf.
                Utility.Deserialize(inStream, sFrei)

            Finally
                ' Flush and Close run whether or not a read failed, so the stream over the input
                ' bytes is closed on every path.
                inStream.Flush()
                inStream.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Erstellt eine eigenständig anwendbare Kopie der einvorhandenen Instanz.
        ''' </summary>
        ''' <returns>Die geklonte Instanz</returns>
        Public Function Clone() As UmLesenRolladenLeiste Implements ISimpleCloneable(Of UmLesenRolladenLeiste).Clone
            ' The new instance arrives with its own fields and an initialized 13-element sFrei.
            ' Each field below is then set to the result of the matching field's own Clone on this
            ' instance.
            Clone = New UmLesenRolladenLeiste()

            Clone.sSchluessel = Me.sSchluessel.Clone()
            Clone.sBez = Me.sBez.Clone()
            Clone.sLieferant = Me.sLieferant.Clone()
            Clone.sSkizzenbereich = Me.sSkizzenbereich.Clone()
            Clone.sSkizze = Me.sSkizze.Clone()
            Clone.sBreite = Me.sBreite.Clone()
            Clone.sStaerke = Me.sStaerke.Clone()
            Clone.sNutbreite = Me.sNutbreite.Clone()
            Clone.sNuttiefe = Me.sNuttiefe.Clone()
            Clone.sNippel = Me.sNippel.Clone()
            Clone.sMechAbw = Me.sMechAbw.Clone()
            Clone.sTechAbw = Me.sTechAbw.Clone()
            Clone.sKgLfm = Me.sKgLfm.Clone()
            Clone.sSchnittMenge = Me.sSchnittMenge.Clone()

            ' Utility.Clone fills the target's existing 13-element array rather than assigning a
            ' new one.
            Utility.Clone(Me.sFrei, Clone.sFrei)
        End Function

        ''' <summary>
        ''' Adds up the size each field reports through Utility.SizeOf, in the same order as
        ''' Serialize. Serialize uses the total as the stream's starting capacity, so a field added
        ''' to Serialize but not here would make that capacity too small.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            SizeOf = 0

            SizeOf += Utility.SizeOf(Me.sSchluessel)
            SizeOf += Utility.SizeOf(Me.sBez)
            SizeOf += Utility.SizeOf(Me.sLieferant)
            SizeOf += Utility.SizeOf(Me.sSkizzenbereich)
            SizeOf += Utility.SizeOf(Me.sSkizze)
            SizeOf += Utility.SizeOf(Me.sBreite)
            SizeOf += Utility.SizeOf(Me.sStaerke)
            SizeOf += Utility.SizeOf(Me.sNutbreite)
            SizeOf += Utility.SizeOf(Me.sNuttiefe)
            SizeOf += Utility.SizeOf(Me.sNippel)
            SizeOf += Utility.SizeOf(Me.sMechAbw)
            SizeOf += Utility.SizeOf(Me.sTechAbw)
            SizeOf += Utility.SizeOf(Me.sKgLfm)
            SizeOf += Utility.SizeOf(Me.sSchnittMenge)
            ' The 13-element sFrei counts as one entry, measured as a whole by Utility.SizeOf.
            SizeOf += Utility.SizeOf(Me.sFrei)
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' Sized up front from SizeOf, the sum of all fifteen entries.
            Dim outStream As New ArchiveStream(Me.SizeOf)

            ' Keeps the return value defined. If any write throws, the exception still propagates
            ' after the Finally block, so callers never get this Nothing as a result.
            Serialize = Nothing

            Try
                outStream.WriteBytes(Utility.Serialize(Me.sSchluessel))
                outStream.WriteBytes(Utility.Serialize(Me.sBez))
                outStream.WriteBytes(Utility.Serialize(Me.sLieferant))
                outStream.WriteBytes(Utility.Serialize(Me.sSkizzenbereich))
                outStream.WriteBytes(Utility.Serialize(Me.sSkizze))
                outStream.WriteBytes(Utility.Serialize(Me.sBreite))
                outStream.WriteBytes(Utility.Serialize(Me.sStaerke))
                outStream.WriteBytes(Utility.Serialize(Me.sNutbreite))
                outStream.WriteBytes(Utility.Serialize(Me.sNuttiefe))
                outStream.WriteBytes(Utility.Serialize(Me.sNippel))
                outStream.WriteBytes(Utility.Serialize(Me.sMechAbw))
                outStream.WriteBytes(Utility.Serialize(Me.sTechAbw))
                outStream.WriteBytes(Utility.Serialize(Me.sKgLfm))
                outStream.WriteBytes(Utility.Serialize(Me.sSchnittMenge))
                outStream.WriteBytes(Utility.Serialize(Me.sFrei))
                ' ToArray runs only after all fifteen writes succeeded, and inside the Try so the
                ' stream is still open.
                Serialize = outStream.ToArray
            Finally
                ' The stream is flushed and closed on both the success and the failure path, after
                ' ToArray has already taken its bytes.
                outStream.Flush()
                outStream.Close()
            End Try
        End Function

#End Region

    End Class

End Namespace
