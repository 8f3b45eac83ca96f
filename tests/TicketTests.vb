Imports Xunit

''' <summary>Orders kept as tickets, the stock they move and the product catalogue.</summary>
Public Class TicketTests

    Public Sub New()
        StartHost()
    End Sub

    ''' <summary>
    ''' Setting line.Ticket after construction adds the line to ticket.TicketLignes through the
    ''' association, as the two lines read back later show. Prices are fixed; only the quantity
    ''' varies.
    ''' </summary>
    Private Shared Function NewLine(ticket As Ticket, article As Article, quantite As Decimal) As TicketLigne
        Dim line As New TicketLigne With {.Article = article, .pVente = 19.9D, .TVA = 20D, .pAchat = 8.5D, .quantite = quantite}
        line.Ticket = ticket
        Return line
    End Function

    <Fact>
    Public Sub OrderIsKeptAsATicketAndReadBack()
        Dim cmdId As String = NewId()
        Dim ticketId As Integer
        Dim heure As Date = Date.Now
        Using dc As New dcLengowDataContext(defs.cxString)
            ' The test inserts TypeRemise 7 with an explicit id, so a row left by an earlier run
            ' is deleted first to avoid a duplicate key.
            dc.ExecuteCommand("DELETE FROM [dbo].[TypeRemise] WHERE [id] = {0}", 7)
            Dim caisse As New Caisse With {.idMag = defs.cstIdMag, .fondCaisse = 150D}
            Dim reglement As New TicketReglement With {.libelle = "Lengow", .idTypeRegl = 9, .montant = 39.8D}
            ' A form bound to the date hears its change under the property's own name.
            Dim changed As New List(Of String)
            ' The handlers record PropertyChanged names. The test expects "date" for both objects,
            ' the property's own name even though it is written in brackets in code.
            AddHandler caisse.PropertyChanged, Sub(s, e) changed.Add(e.PropertyName)
            AddHandler reglement.PropertyChanged, Sub(s, e) changed.Add(e.PropertyName)
            caisse.[date] = Date.Today
            reglement.[date] = Date.Today
            Assert.Equal({"date", "date"}, changed.ToArray())
            ' montant has three decimals (39.805) and reads back as 39.81, so the stored column
            ' keeps two decimals and rounds the half up.
            Dim ticket As New Ticket With {.idVendeur = 3, .montant = 39.805D, .nomClient = "Lengow", .heure = heure}
            Dim remise As New TypeRemise With {.id = 7, .nom = "Marketplace", .visible = True}
            ' Adding the ticket to caisse.Ticket sets ticket.Caisse, and assigning
            ' MS_TicketCmdInfo sets its Ticket back-link, as asserted below.
            caisse.Ticket.Add(ticket)
            Dim first As TicketLigne = NewLine(ticket, New Article(), 1D)
            first.TypeRemise = remise
            ' The second line carries no discount. The later Single on idTypeRemise.HasValue
            ' relies on only the first line having one.
            NewLine(ticket, New Article(), 2D)
            ticket.TicketReglements.Add(reglement)
            ticket.MS_TicketCmdInfo = New MS_TicketCmdInfo With {.cmdId = cmdId, .marketplace = defs.MarketEnum.Amazon, .status = defs.StatusEnum.ToCreate, .idFlux = "55"}

            ' Both sides of each link are kept in step before anything is stored.
            Assert.Same(caisse, ticket.Caisse)
            Assert.Contains(first, remise.TicketLignes)
            Assert.Same(ticket, ticket.MS_TicketCmdInfo.Ticket)
            ' Only the caisse is inserted, yet the ticket, its lines, articles, discount, payment
            ' and order info are all stored by this one SubmitChanges, reached through the links.
            dc.Caisse.InsertOnSubmit(caisse)
            dc.SubmitChanges()
            ticketId = ticket.id
            Assert.NotEqual(0, ticketId)
            ' After the insert the generated keys have flowed into the foreign keys: the order
            ' info's idTicket and the ticket's idCaisse.
            Assert.Equal(ticketId, ticket.MS_TicketCmdInfo.idTicket)
            Assert.Equal(caisse.id, ticket.idCaisse)

            ' A loaded row is updated with every old value compared, the rounded ones included.
            ticket.nomClient = "Client Lengow"
            dc.SubmitChanges()
        End Using

        Using dc As New dcLengowDataContext(defs.cxString)
            Dim ticket As Ticket = dc.Tickets.Single(Function(t) t.id = ticketId)
            Assert.Equal("Client Lengow", ticket.nomClient)
            ' The 39.805 set before the insert comes back rounded to 39.81.
            Assert.Equal(39.81D, ticket.montant)
            Assert.Equal(defs.cstIdMag, ticket.Caisse.idMag)
            Assert.Equal(2, ticket.TicketLignes.Count)
            Assert.Equal(3D, ticket.TicketLignes.Sum(Function(l) l.quantite))
            ' Each line's idArticle equals its article's generated id, so the new article keys
            ' were written into the lines.
            Assert.All(ticket.TicketLignes, Sub(l) Assert.Equal(l.idArticle, l.Article.id))
            Assert.Equal("Marketplace", ticket.TicketLignes.Single(Function(l) l.idTypeRemise.HasValue).TypeRemise.nom)
            ' idTypeRegl is a Byte column, hence the CByte.
            Assert.Equal(CByte(9), ticket.TicketReglements.Single().idTypeRegl)
            Assert.Equal(cmdId, ticket.MS_TicketCmdInfo.cmdId)
        End Using
    End Sub

    <Fact>
    Public Sub UpdateStockFromTicketMovesTheStockOfTheTicketsShop()
        Using dc As New dcLengowDataContext(defs.cxString)
            Dim shirt As New Article(), tie As New Article()
            ' The shop whose stock moves is the ticket's Caisse.idMag. Rows of another shop must
            ' stay as they are.
            Dim ticket As New Ticket With {.Caisse = New Caisse With {.idMag = defs.cstIdMag, .[date] = Date.Today}, .heure = Date.Now}
            NewLine(ticket, shirt, 1D)
            NewLine(ticket, shirt, 2D)
            NewLine(ticket, tie, 1D)
            dc.Tickets.InsertOnSubmit(ticket)
            dc.SubmitChanges()
            ' The shirt has stock in cstIdMag and in cstIdMag + 1. Only the first row should
            ' change.
            dc.StockMags.InsertAllOnSubmit({New StockMag With {.idMag = defs.cstIdMag, .idArticle = shirt.id, .stock = 5D},
                                            New StockMag With {.idMag = defs.cstIdMag, .idArticle = tie.id, .stock = 0D},
                                            New StockMag With {.idMag = defs.cstIdMag + 1, .idArticle = shirt.id, .stock = 4D}})
            dc.SubmitChanges()

            Dim negative As Integer? = Nothing
            ' With False the quantities are taken off. The shirt goes from 5 to 5 − (1 + 2) = 2,
            ' the tie from 0 to −1, and negative reports 1, the one row below zero. The other shop
            ' keeps 4, and the return value is 0.
            Assert.Equal(0, dc.UpdateStockFromTicket(ticket.id, False, negative))
            Assert.Equal(1, negative)
            Assert.Equal({2D, -1D, 4D}, Stocks(shirt.id, tie.id))

            ' With True the same quantities are put back, restoring 5 and 0, and negative becomes
            ' 0.
            Assert.Equal(0, dc.UpdateStockFromTicket(ticket.id, True, negative))
            Assert.Equal(0, negative)
            Assert.Equal({5D, 0D, 4D}, Stocks(shirt.id, tie.id))
        End Using
    End Sub

    ''' <summary>
    ''' The stocks are read in a new context so the values come from the database, not from objects
    ''' the caller's context already tracks.
    ''' </summary>
    Private Shared Function Stocks(shirt As Long, tie As Long) As Decimal()
        Using dc As New dcLengowDataContext(defs.cxString)
            ' Single throws unless exactly one row exists for the shop and article pair.
            Dim stock = Function(mag As Integer, article As Long) dc.StockMags.Single(Function(s) s.idMag = mag AndAlso s.idArticle = article).stock
            Return {stock(defs.cstIdMag, shirt), stock(defs.cstIdMag, tie), stock(defs.cstIdMag + 1, shirt)}
        End Using
    End Function

    <Fact>
    Public Sub ModelIsKeptWithItsCatalogueLinks()
        Dim modelId As Integer
        Using dc As New dcLengowDataContext(defs.cxString)
            ' Ids 901 and 902 are inserted explicitly below, so rows left by an earlier run are
            ' removed first to avoid duplicate keys.
            dc.ExecuteCommand("DELETE FROM [dbo].[SousCategorie] WHERE [id] = {0}", 901)
            dc.ExecuteCommand("DELETE FROM [dbo].[FournMag] WHERE [id] = {0}", 902)
            Dim model As New Model With {.nom = "Chemise Oxford", .idGri1 = 1, .visible = True,
                                         .SousCategorie = New SousCategorie With {.id = 901}, .FournMag = New FournMag With {.id = 902}}
            ' The article, and the MS_Model with its MS_Matiere, are stored along with the model
            ' through its collections. They are then found through those links in a fresh context.
            model.Articles.Add(New Article())
            model.MS_Models.Add(New MS_Model With {.description = "Chemise en coton", .MS_Matiere = New MS_Matiere With {.matiere = "100% coton"}})
            dc.Models.InsertOnSubmit(model)
            dc.SubmitChanges()
            modelId = model.id
        End Using

        Using dc As New dcLengowDataContext(defs.cxString)
            Dim model As Model = dc.Models.Single(Function(m) m.id = modelId)
            Assert.Equal(901, model.SousCategorie.id)
            ' The supplier's Models list contains the reloaded model, so the link works from both
            ' sides.
            Assert.Contains(model, model.FournMag.Models)
            Assert.Equal(modelId, model.Articles.Single().Model.id)
            Dim description As MS_Model = model.MS_Models.Single()
            Assert.Equal("Chemise en coton", description.description)
            Assert.Equal("100% coton", description.MS_Matiere.matiere)
        End Using
    End Sub

End Class
