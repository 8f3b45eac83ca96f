' Keeps named string settings in an in-memory list backed by the MS_Options table. The constructor
' either seeds fifteen default rows and submits them when the table is empty, or loads those same
' rows by name. GetOption and SetOption then read and change entries in that list. Because the
' rows come from the data context, SetOption changes reach the database only when SaveData
' submits.
Imports Syvoza.slTools.cTools
Public Class cLengowOptions
    Private db As dcLengowDataContext
    Private OptionTable As New List(Of MS_Option)
    Public Function GetOption(ByVal optName As String) As String
        ' Find returns Nothing for an unknown name, so reading valeur then throws a
        ' NullReferenceException; the same holds in SetOption.
        Return OptionTable.Find(Function(o) o.nom = optName).valeur
    End Function

    Public Sub SetOption(ByVal optName As String, ByVal optValue As String)
        OptionTable.Find(Function(o) o.nom = optName).valeur = optValue
    End Sub

    Public Function GetDesc(ByVal desc As String) As String
        ' A code such as "d3" maps to the Desc3 option text. Any other input, including "D0", "D7"
        ' or a longer string, is returned unchanged.
        If desc.Length = 2 AndAlso desc.ToUpper()(0) = "D" AndAlso IsInteger(desc(1)) Then
            Dim num As Integer = CStr(desc(1))
            If num > 0 And num <= 5 Then
                Return GetOption("Desc" & num)
            End If
        End If
        Return desc
    End Function

    Public Function isSolde() As Boolean
        ' The stored string is converted implicitly, so the default "False" gives False, while
        ' text that cannot be converted throws.
        Return GetOption("Soldes")
    End Function

    Public Sub New()
        db = New extLengowProcess.dcLengowDataContext(defs.cxString)
        If db.MS_Options.Count = 0 Then
            OptionTable.Add(New MS_Option With {.nom = "Soldes", .valeur = "False"})
            OptionTable.Add(New MS_Option With {.nom = "PromoTexte", .valeur = ""})
            ' Dates are stored as short date strings in the current culture.
            OptionTable.Add(New MS_Option With {.nom = "DateDebutPromo", .valeur = Now.ToShortDateString})
            OptionTable.Add(New MS_Option With {.nom = "DateFinPromo", .valeur = Now.ToShortDateString})
            OptionTable.Add(New MS_Option With {.nom = "DescCodePromo", .valeur = ""})
            OptionTable.Add(New MS_Option With {.nom = "CodePromo", .valeur = ""})
            OptionTable.Add(New MS_Option With {.nom = "ShopInfo", .valeur = ""})
            OptionTable.Add(New MS_Option With {.nom = "Delais", .valeur = "1"})
            OptionTable.Add(New MS_Option With {.nom = "Poids", .valeur = "0.37"})
            OptionTable.Add(New MS_Option With {.nom = "SecuriteStock", .valeur = "10"})
            For n As Integer = 1 To 5
                OptionTable.Add(New MS_Option With {.nom = "Desc" & n, .valeur = ""})
            Next
            db.MS_Options.InsertAllOnSubmit(OptionTable)
            SaveData()
        Else
            LoadOptions()
        End If
    End Sub

    Public Sub LoadOptions()
        ' Clearing first keeps a reload from adding every entry twice.
        OptionTable.Clear()
        ' First throws if any expected row is missing, for example when the table has rows but not
        ' all fifteen names.
        OptionTable.Add(db.MS_Options.First(Function(o) o.nom = "Soldes"))
        OptionTable.Add(db.MS_Options.First(Function(o) o.nom = "PromoTexte"))
        OptionTable.Add(db.MS_Options.First(Function(o) o.nom = "DateDebutPromo"))
        OptionTable.Add(db.MS_Options.First(Function(o) o.nom = "DateFinPromo"))
        OptionTable.Add(db.MS_Options.First(Function(o) o.nom = "DescCodePromo"))
        OptionTable.Add(db.MS_Options.First(Function(o) o.nom = "CodePromo"))
        OptionTable.Add(db.MS_Options.First(Function(o) o.nom = "ShopInfo"))
        OptionTable.Add(db.MS_Options.First(Function(o) o.nom = "Delais"))
        OptionTable.Add(db.MS_Options.First(Function(o) o.nom = "Poids"))
        OptionTable.Add(db.MS_Options.First(Function(o) o.nom = "SecuriteStock"))
        For n As Integer = 1 To 5
            Dim descName As String = "Desc" & n
            OptionTable.Add(db.MS_Options.First(Function(o) o.nom = descName))
        Next
    End Sub
    Public Sub SaveData()
        ' Writes both the rows queued by the constructor and any valeur changes made through
        ' SetOption.
        db.SubmitChanges()
    End Sub
End Class
