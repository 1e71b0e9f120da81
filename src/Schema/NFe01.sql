-- NFe01.mdb: tax rules per natureza, pessoa and CST (DAO.Regras). DAO.Regras sends the CST
-- with one trailing space ("00 "), as a Jet Char(3) column holds it; RTRIM matches "00" and "00 " alike.
CREATE TABLE sittributaria (
  natureza TEXT, pessoa TEXT, sittributaria TEXT COLLATE RTRIM, cfop TEXT, codigoNFE INTEGER, cofins TEXT,
  pis TEXT, compoeTotal BIT, estado TEXT, operacaoPropria BIT, permiteIcms BIT, regime TEXT,
  sitTribIpi TEXT, sitTributariaNfe TEXT, tipoCofins TEXT, tipoPis TEXT
);
