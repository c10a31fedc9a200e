-- The shops' database (PostgreSQL), in its plainest working form: the tables that selraFen and the host
-- read, and the two stored procedures. Loading it again changes nothing.
CREATE TABLE IF NOT EXISTS critere (id serial PRIMARY KEY, nom text NOT NULL);
CREATE TABLE IF NOT EXISTS categories (id serial PRIMARY KEY, nom text NOT NULL);
CREATE TABLE IF NOT EXISTS couleurs (id serial PRIMARY KEY, nom text NOT NULL);
CREATE TABLE IF NOT EXISTS fournmags (id serial PRIMARY KEY, raison_sociale text NOT NULL, type int NOT NULL);
CREATE TABLE IF NOT EXISTS models (id serial PRIMARY KEY, nom text NOT NULL, rayon text NOT NULL DEFAULT '',
    idfourn int, idcateg int, obs text, image text, prixvente numeric(12,2) NOT NULL DEFAULT 0);
CREATE TABLE IF NOT EXISTS mod_crits (idmod int NOT NULL, idcrit int NOT NULL, PRIMARY KEY (idmod, idcrit));
CREATE TABLE IF NOT EXISTS articles (id bigint PRIMARY KEY, idmod int NOT NULL, idcoul int NOT NULL, idtaille int NOT NULL DEFAULT 0,
    dernierpa numeric(12,2) NOT NULL DEFAULT 0);
CREATE TABLE IF NOT EXISTS stockmags (idmag int NOT NULL, idart bigint NOT NULL, quantite int NOT NULL DEFAULT 0,
    prixachatmoy numeric(12,2) NOT NULL DEFAULT 0, PRIMARY KEY (idmag, idart));
CREATE TABLE IF NOT EXISTS es_accessoires (idart bigint PRIMARY KEY);
CREATE TABLE IF NOT EXISTS objectif (id serial PRIMARY KEY, idmag int NOT NULL, date timestamp NOT NULL, montant numeric(12,2) NOT NULL);
CREATE TABLE IF NOT EXISTS statmags (idmag int NOT NULL, date timestamp NOT NULL, totvente numeric(12,2) NOT NULL DEFAULT 0,
    reeltotvente numeric(12,2) NOT NULL DEFAULT 0, reelnbrvente int NOT NULL DEFAULT 0, reelnbrarticle int NOT NULL DEFAULT 0,
    nbrpassage int NOT NULL DEFAULT 0, PRIMARY KEY (idmag, date));
CREATE TABLE IF NOT EXISTS statventes (id serial PRIMARY KEY, idmag int NOT NULL, idvendeur int NOT NULL, idart bigint NOT NULL,
    idmod int NOT NULL, date timestamp NOT NULL, heure text NOT NULL, quantite int NOT NULL, prixvente numeric(12,2) NOT NULL);
CREATE TABLE IF NOT EXISTS caisse (id serial PRIMARY KEY, idmag int NOT NULL, date timestamp NOT NULL);
CREATE TABLE IF NOT EXISTS tickets (id serial PRIMARY KEY, idcaisse int NOT NULL, idfidel int NOT NULL DEFAULT 0);
CREATE TABLE IF NOT EXISTS vendeurs (id serial PRIMARY KEY, nom text NOT NULL, prenom text NOT NULL, actif boolean NOT NULL DEFAULT true,
    idmag int NOT NULL, salairej numeric(12,2));
CREATE TABLE IF NOT EXISTS statvendeurs (idmag int NOT NULL, idvendeur int NOT NULL, date timestamp NOT NULL,
    totvente numeric(12,2) NOT NULL DEFAULT 0, reeltotvente numeric(12,2) NOT NULL DEFAULT 0, reelnbrvente int NOT NULL DEFAULT 0,
    reelnbrarticle int NOT NULL DEFAULT 0, PRIMARY KEY (idmag, idvendeur, date));
CREATE TABLE IF NOT EXISTS es_casieges (id serial PRIMARY KEY, mois timestamp NOT NULL, ca numeric(12,2) NOT NULL DEFAULT 0,
    nbrjours int NOT NULL DEFAULT 0);
CREATE TABLE IF NOT EXISTS es_salaires (id serial PRIMARY KEY, nom text, prenom text, salairej numeric(12,2) NOT NULL DEFAULT 0,
    dateentree timestamp NOT NULL, datesortie timestamp NOT NULL);
CREATE TABLE IF NOT EXISTS es_bons (id serial PRIMARY KEY, numero text NOT NULL, idclient int NOT NULL, datelivr timestamp NOT NULL,
    remise float8 NOT NULL DEFAULT 0, pointe boolean NOT NULL, obs text, client boolean NOT NULL);
CREATE TABLE IF NOT EXISTS es_bonlignes (id serial PRIMARY KEY, idbon int NOT NULL REFERENCES es_bons (id), idart bigint NOT NULL,
    quantite int NOT NULL, prixunitaire numeric(12,2) NOT NULL);

-- The best-selling models carrying criterion idCrit, from dateDebut included to dateFin excluded (dates
-- as dd/MM/yyyy text), in shop idMag or, when it is 0, in the shops listed in magList: 20 at most.
CREATE OR REPLACE FUNCTION es_hitparade(idcrit int, datedebut text, datefin text, idmag int, maglist text)
RETURNS TABLE (libart text, rayon text) LANGUAGE sql STABLE AS $$
    SELECT m.nom, m.rayon
    FROM statventes v JOIN models m ON m.id = v.idmod JOIN mod_crits c ON c.idmod = m.id AND c.idcrit = $1
    WHERE v.heure <> '0' AND v.date >= to_date($2, 'DD/MM/YYYY') AND v.date < to_date($3, 'DD/MM/YYYY')
      AND ((($4) <> 0 AND v.idmag = $4) OR (($4) = 0 AND v.idmag::text = ANY (string_to_array(replace($5, ' ', ''), ','))))
    GROUP BY m.id, m.nom, m.rayon
    ORDER BY SUM(v.quantite) DESC, m.nom
    LIMIT 20
$$;

-- Sets the average purchase price of every stock row whose article has the model and colour (and the
-- size, unless idTaille is 0).
CREATE OR REPLACE FUNCTION updatestockpa(idmod int, idtaille int, idcoul int, pa numeric) RETURNS int LANGUAGE sql AS $$
    UPDATE stockmags s SET prixachatmoy = $4 FROM articles a
    WHERE a.id = s.idart AND a.idmod = $1 AND a.idcoul = $3 AND ($2 = 0 OR a.idtaille = $2);
    SELECT 0
$$;

-- LINQ to SQL compares bit columns with 1 and 0, as SQL Server does.
CREATE OR REPLACE FUNCTION bool_eq_int(boolean, int) RETURNS boolean LANGUAGE sql IMMUTABLE AS 'SELECT $1 = ($2 <> 0)';
DO $$ BEGIN
    CREATE OPERATOR = (LEFTARG = boolean, RIGHTARG = int, FUNCTION = bool_eq_int);
EXCEPTION WHEN duplicate_function THEN NULL;
END $$;
