' Stand-in for the host program's own library Syvoza.slConnect, which is not in this repository:
' only the members that extLengowProcess calls.
Imports System.Configuration

Namespace Syvoza.slConnect

    Public Module gDBConfigMgr
        ''' <summary>The host's connection string to its database, the entry "Detail" of the
        ''' running program's .config.</summary>
        Public ReadOnly Property cxString As String
            Get
                Return ConfigurationManager.ConnectionStrings("Detail").ConnectionString
            End Get
        End Property
    End Module

End Namespace
