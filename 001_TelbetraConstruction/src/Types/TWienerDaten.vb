' Holds a number, a 20-wide fixed string, a width and a nested TWienerPreisDaten, and converts
' them to and from bytes. Serialize writes iNr, sBez and iBreite, followed by the nested record's
' bytes. Deserialize reads the same four fields in that order. SizeOf adds the nested record's
' size to the three plain fields. A field added to one of these methods has to go in at the same
' position in all three. Clone copies the Short values and clones both reference fields, so the
' copy does not hold the source's string or price objects.
Imports Telbetra.Construction.IO
Imports Telbetra.Construction.Text
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class TWienerDaten : Implements ISimpleCloneable(Of TWienerDaten), ITransformable

#Region " m_iNr As Short "

        Private m_iNr As Short

        Public Property iNr() As Short
            Get
                Return m_iNr
            End Get
            Set(ByVal value As Short)
                m_iNr = value
            End Set
        End Property

#End Region

#Region " m_sBez As FixedString "

        Private m_sBez As New FixedString(20)

        Public Property sBez() As FixedString
            Get
                Return m_sBez
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Rebuilt at the field's own length rather than keeping the caller's instance,
                ' unlike tPreis below.
                m_sBez = New FixedString(m_sBez.Length, value)
            End Set
        End Property

#End Region

#Region " m_iBreite As Short "

        Private m_iBreite As Short

        Public Property iBreite() As Short
            Get
                Return m_iBreite
            End Get
            Set(ByVal value As Short)
                m_iBreite = value
            End Set
        End Property

#End Region

#Region " m_tPreis As TWienerPreisDaten "

        Private m_tPreis As New TWienerPreisDaten

        Public Property tPreis() As TWienerPreisDaten
            Get
                Return m_tPreis
            End Get
            Set(ByVal value As TWienerPreisDaten)
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Stores the caller's object itself, so later changes made through that reference
                ' show up in this record.
                m_tPreis = value
            End Set
        End Property

#End Region

#Region " Constructors "

        Public Sub New()
            ' Nothing to do here
        End Sub

        Public Sub New(ByVal transformation As Byte())
            MyBase.New()

            Deserialize(transformation)
        End Sub

#End Region

#Region " ITransformable Members "

        Const s_Version As Integer = 1

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return TWienerDaten.s_Version
            End Get
        End Property

        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize

            Dim stream As New ArchiveStream(transformation)
            Try

                Utility.Deserialize(stream, iNr)
                Utility.Deserialize(stream, sBez)
                Utility.Deserialize(stream, iBreite)
                ' A cast expression cannot be assigned back. Any values read therefore land only
                ' in the existing tPreis instance, and tPreis keeps pointing to the same object.
                Utility.Deserialize(stream, CType(tPreis, ITransformable))
            Finally

                ' Closed in Finally, so a failed read still releases the stream.
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        Public Function Clone() As TWienerDaten Implements ISimpleCloneable(Of TWienerDaten).Clone

            ' tPreis.Clone gives the copy its own price record, so editing the copy's prices
            ' leaves the source untouched.
            Return New TWienerDaten With { _
                .iNr = Me.iNr, _
                .sBez = Me.sBez.Clone, _
                .iBreite = Me.iBreite, _
                .tPreis = Me.tPreis.Clone _
            }
        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 _
                + Utility.SizeOf(iNr) _
                + Utility.SizeOf(sBez) _
                + Utility.SizeOf(iBreite) _
                + Utility.SizeOf(tPreis) _
                + 0
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            With New ArchiveStream(SizeOf)
                Dim retv As Byte() = Nothing
                Try

                    .WriteBytes(Utility.Serialize(iNr))
                    .WriteBytes(Utility.Serialize(sBez))
                    .WriteBytes(Utility.Serialize(iBreite))
                    ' The nested record's bytes come last, after iBreite, matching the final read
                    ' in Deserialize.
                    .WriteBytes(Utility.Serialize(tPreis))

                    retv = .ToArray
                Finally

                    .Flush()
                    .Close()
                End Try

                ' A failed write never reaches this Return; the exception leaves the method after
                ' Finally has closed the stream.
                Return retv
            End With
        End Function

#End Region

    End Class
End Namespace
