' Stand-in for the host program's own library Syvoza.slTools, which is not in this repository:
' only the members that extLengowProcess calls.
Namespace Syvoza.slTools

    Public Class cTools
        ''' <summary>True when the text is a whole number.</summary>
        Public Shared Function IsInteger(ByVal text As String) As Boolean
            Dim n As Long
            Return Long.TryParse(text, n)
        End Function
    End Class

    Public Class SyvozaMessage
        ''' <summary>The host shows a message box; this writes caption and text to the console, so an
        ''' unattended run never blocks.</summary>
        Public Shared Sub Show(ByVal text As String, ByVal caption As String)
            Console.WriteLine("[" & caption & "] " & text)
        End Sub
    End Class

End Namespace
