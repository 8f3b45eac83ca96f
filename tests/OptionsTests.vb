Imports Xunit

''' <summary>Start-up, the lookups and the options kept in dbo.MS_Options.</summary>
Public Class OptionsTests

    ''' <summary>
    ''' StartHost fills defs once per run; these tests read its lookups and connection string.
    ''' </summary>
    Public Sub New()
        StartHost()
    End Sub

    <Fact>
    Public Sub StartUpWritesTheDefaultsToAnEmptyTableThenLoadsThem()
        Using dc As New dcLengowDataContext(defs.cxString)
            ' An empty MS_Options table makes the next InitLengowData write the default options
            ' before loading them.
            dc.ExecuteCommand("DELETE FROM [dbo].[MS_Options]")
        End Using
        ' A new start of the host: the lookups are filled again.
        defs.Markets.Clear() : defs.Sizes.Clear() : defs.SCat.Clear()
        ' The three lookups are cleared first so the assertions see only what this start-up loads.
        defs.InitLengowData(Syvoza.slConnect.gDBConfigMgr.cxString)

        Assert.Equal("S-37/38", defs.Sizes("37/38"))
        Assert.Equal("COUPE SLIM FIT (CINTREE)", defs.SCat("SLIM"))
        Assert.Equal(5, defs.Markets.Count)
        Using dc As New dcLengowDataContext(defs.cxString)
            ' Fifteen default rows are written. A default with no value, such as Desc5, reads back
            ' as an empty string.
            Assert.Equal(15, dc.MS_Options.Count())
        End Using
        Dim loaded As New cLengowOptions()
        Assert.Equal("0.37", loaded.GetOption("Poids"))
        Assert.Equal("10", loaded.GetOption("SecuriteStock"))
        Assert.Equal("", loaded.GetOption("Desc5"))
        Assert.False(loaded.isSolde())
    End Sub

    <Fact>
    Public Sub GetMarketInfoFindsAMarketplaceByNameInAnyCase()
        ' The name lookup ignores case. An unknown name and Nothing both give Nothing rather than
        ' an exception.
        Assert.Equal(defs.MarketEnum.Amazon, defs.GetMarketInfo("amazon").marketId)
        Assert.Equal("rdc", defs.GetMarketInfo("RUEDUCOMMERCE").marketURL)
        Assert.Null(defs.GetMarketInfo("ebay"))
        Assert.Null(defs.GetMarketInfo(Nothing))
    End Sub

    <Fact>
    Public Sub SavedOptionIsReadByTheNextOptions()
        Dim text As String = "Promo " & NewId()
        Dim options As New cLengowOptions()
        options.SetOption("PromoTexte", text)
        options.SaveData()
        ' A new cLengowOptions reads the value from the database, which shows SaveData stores it.
        Assert.Equal(text, New cLengowOptions().GetOption("PromoTexte"))
        ' Reloading does not add the options twice.
        options.LoadOptions()
        Assert.Equal(text, options.GetOption("PromoTexte"))
        ' An unknown option name throws NullReferenceException instead of returning Nothing.
        Assert.Throws(Of NullReferenceException)(Function() options.GetOption("Inconnue"))
    End Sub

    <Fact>
    Public Sub GetDescGivesTheTemplateOfACode()
        Dim options As New cLengowOptions()
        options.SetOption("Desc3", "Chemise en coton")
        ' The code is matched without regard to case, so "d3" finds Desc3. Codes that match no
        ' option, such as D9, Dx or X, come back unchanged.
        Assert.Equal("Chemise en coton", options.GetDesc("d3"))
        Assert.Equal("D9", options.GetDesc("D9"))
        Assert.Equal("Dx", options.GetDesc("Dx"))
        Assert.Equal("X", options.GetDesc("X"))
    End Sub

    <Fact>
    Public Sub IsSoldeFollowsTheSalesOption()
        Dim options As New cLengowOptions()
        ' isSolde follows the Soldes option's text: "True" turns it on, "False" off.
        options.SetOption("Soldes", "True")
        Assert.True(options.isSolde())
        options.SetOption("Soldes", "False")
        Assert.False(options.isSolde())
    End Sub

    <Fact>
    Public Sub DefaultDataContextUsesTheConnectionOfTheConfig()
        Using dc As New dcLengowDataContext()
            ' The parameterless constructor takes its connection from the config, whose database
            ' is expected to be Detail with exactly one Soldes row.
            Assert.Equal("Detail", dc.Connection.Database)
            Assert.Equal(1, dc.MS_Options.Count(Function(o) o.nom = "Soldes"))
        End Using
    End Sub

End Class
