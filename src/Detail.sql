-- Schema of the host's database "Detail" for the tables that dcLengowDataContext maps, in
-- MariaDB's dialect (the database that runs here in place of SQL Server; SQL Server's dbo.X is
-- table X of the MariaDB database Detail). Loaded by start-db.sh into a new database.
CREATE DATABASE Detail;
USE Detail;

CREATE TABLE MS_Options (nom VARCHAR(50) NOT NULL PRIMARY KEY, valeur VARCHAR(500) NOT NULL);
CREATE TABLE MS_Matiere (id INT NOT NULL AUTO_INCREMENT PRIMARY KEY, matiere VARCHAR(250) NOT NULL);
CREATE TABLE MS_Model (idMod INT NOT NULL PRIMARY KEY, idMatiere INT NOT NULL, description VARCHAR(500));
CREATE TABLE Model (id INT NOT NULL AUTO_INCREMENT PRIMARY KEY, nom VARCHAR(25) NOT NULL, idSCat INT NOT NULL,
  idFourn INT NOT NULL, imageFile VARCHAR(256), idGri1 INT NOT NULL, idGri2 INT, observations VARCHAR(255),
  visible TINYINT(1) NOT NULL, compteNat VARCHAR(13), compteExport VARCHAR(13), compteCE VARCHAR(13), compteFRExo VARCHAR(13));
CREATE TABLE SousCategorie (id INT NOT NULL PRIMARY KEY);
CREATE TABLE Categorie (id INT NOT NULL PRIMARY KEY);
CREATE TABLE couleur (id INT NOT NULL PRIMARY KEY);
CREATE TABLE Taille (id INT NOT NULL PRIMARY KEY);
CREATE TABLE FournMag (id INT NOT NULL PRIMARY KEY);
CREATE TABLE Article (id BIGINT NOT NULL AUTO_INCREMENT PRIMARY KEY, idMod INT NOT NULL);
CREATE TABLE StockMag (idMag INT NOT NULL, idArticle BIGINT NOT NULL, stock DECIMAL(9,2) NOT NULL, PRIMARY KEY (idMag, idArticle));
CREATE TABLE Caisse (id INT NOT NULL AUTO_INCREMENT PRIMARY KEY, idMag INT NOT NULL, `date` DATETIME(3) NOT NULL,
  fondCaisse DECIMAL(19,2) NOT NULL, closed TINYINT(1) NOT NULL, closedTime DATETIME(3), commentaire VARCHAR(250));
CREATE TABLE Ticket (id INT NOT NULL AUTO_INCREMENT PRIMARY KEY, idCaisse INT NOT NULL, idVendeur INT NOT NULL,
  montant DECIMAL(19,2) NOT NULL, nomClient VARCHAR(30), optionTicket INT, heure DATETIME(3) NOT NULL, idFidel INT);
CREATE TABLE TypeRemise (id SMALLINT NOT NULL PRIMARY KEY, nom VARCHAR(30) NOT NULL, visible TINYINT(1) NOT NULL);
CREATE TABLE TypeReglement (idTypeRegl INT NOT NULL PRIMARY KEY, NameTypeRegl VARCHAR(50) NOT NULL);
CREATE TABLE TicketLigne (id BIGINT NOT NULL AUTO_INCREMENT PRIMARY KEY, idTicket INT NOT NULL, idArticle BIGINT NOT NULL,
  pVente DECIMAL(19,2) NOT NULL, remise DECIMAL(19,2), idTypeRemise SMALLINT, TVA DECIMAL(5,2) NOT NULL,
  pAchat DECIMAL(19,2) NOT NULL, idAncienArticle BIGINT, quantite DECIMAL(9,2) NOT NULL);
CREATE TABLE TicketReglement (id BIGINT NOT NULL AUTO_INCREMENT PRIMARY KEY, idTicket INT NOT NULL, libelle VARCHAR(30) NOT NULL,
  idTypeRegl TINYINT UNSIGNED NOT NULL, montant DECIMAL(19,2) NOT NULL, montantDevise DECIMAL(19,2), `date` DATETIME(3));
CREATE TABLE MS_TicketCmdInfo (idTicket INT NOT NULL PRIMARY KEY, cmdId VARCHAR(50) NOT NULL, marketplace INT NOT NULL,
  status INT NOT NULL, tracking VARCHAR(50), idFlux VARCHAR(50), statusStr VARCHAR(50));

-- For each line of the ticket, the stock of its article in the ticket's shop (Caisse.idMag) goes
-- down by the line's quantity, or up when annulation is true. checkStockNeg comes back as the
-- number of those articles whose stock is now below zero. (SQL Server's return value 0 has no
-- MariaDB counterpart: a procedure that sets none returns 0.)
DELIMITER //
CREATE PROCEDURE UpdateStockFromTicket(IN idTicket INT, IN annulation TINYINT(1), INOUT checkStockNeg INT)
BEGIN
  UPDATE StockMag s JOIN (SELECT l.idArticle, c.idMag, SUM(l.quantite) AS q FROM TicketLigne l
      JOIN Ticket t ON t.id = l.idTicket JOIN Caisse c ON c.id = t.idCaisse
      WHERE l.idTicket = idTicket GROUP BY l.idArticle, c.idMag) x ON x.idArticle = s.idArticle AND x.idMag = s.idMag
    SET s.stock = s.stock + IF(annulation, x.q, -x.q);
  SELECT COUNT(*) INTO checkStockNeg FROM StockMag s
    WHERE s.stock < 0 AND EXISTS (SELECT 1 FROM TicketLigne l JOIN Ticket t ON t.id = l.idTicket JOIN Caisse c ON c.id = t.idCaisse
      WHERE l.idTicket = idTicket AND l.idArticle = s.idArticle AND c.idMag = s.idMag);
END//
DELIMITER ;
