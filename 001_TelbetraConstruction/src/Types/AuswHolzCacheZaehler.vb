Namespace Types
    ''' <summary>
    ''' Cache hält alleine memory-objects, welche nicht zu überladen ist.
    ''' Daher wird die KlasseNur als komprimierter Wert im Cache abgelegt.
    ''' also als code und MemorySize von Type <seealso cref="AuswHolzCacheZaehler"/>
    ''' Die sonstige Nutz-Information ist keine Zähler, sondern "HolzZeichnung"
    ''' z.B
    ''' <para>Steg-Alu => Steg-ALU-OberUnten-Breite (bei DB H03c)</para>
    ''' <para>StulpLeiste-CodeOberUnten</para>
    ''' <para>QPfostenbreiten</para>
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class AuswHolzCacheZaehler : Implements ISimpleCloneable(Of AuswHolzCacheZaehler)

        ''' <summary>
        ''' Only three value fields and no byte layout. Clone copies all of them, so the copy shares
        ''' nothing with this instance. iEndProf is Integer, while the other two are Short.
        ''' </summary>
        Private m_iEndProf As Integer
        Private m_iAluSteg As Short
        Private m_iStulpLeiste As Short

        Public Property iEndProf As Integer
            Get
                Return Me.m_iEndProf
            End Get
            Set(value As Integer)
                Me.m_iEndProf = value
            End Set
        End Property

        Public Property iAluSteg As Short
            Get
                Return Me.m_iAluSteg
            End Get
            Set(value As Short)
                Me.m_iAluSteg = value
            End Set
        End Property
        Public Property iStulpLeiste As Short
            Get
                Return Me.m_iStulpLeiste
            End Get
            Set(value As Short)
                Me.m_iStulpLeiste = value
            End Set
        End Property
        Public Shadows Function Clone() As AuswHolzCacheZaehler Implements ISimpleCloneable(Of AuswHolzCacheZaehler).Clone
            Return New AuswHolzCacheZaehler With {
                .iEndProf = Me.iEndProf,
                .iAluSteg = Me.iAluSteg,
                .iStulpLeiste = Me.iStulpLeiste
            }
        End Function
    End Class
End Namespace
