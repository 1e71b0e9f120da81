-- Empresa.mdb: the companies the till can open (DAO.Empresa, Caixa.AbreBancoDados).
CREATE TABLE empresa (
  código INTEGER PRIMARY KEY, Empresa TEXT NOT NULL, Fantasia TEXT, cgc TEXT, IEstadual TEXT,
  Endereço TEXT, Numero TEXT, Bairro TEXT, Cidade TEXT, Estado TEXT, Cep TEXT, Contato TEXT,
  Fone TEXT, Fax TEXT, EndCobrança TEXT, EndEntrega TEXT, Atualiza_Pedido TEXT, IBGE TEXT,
  CodMunicipio TEXT, Regime TEXT, BancoDeDados TEXT, NomeDoUsuario TEXT, Servidor TEXT,
  NomeDoBanco TEXT, Usuario TEXT, Senha TEXT, TipoDataSQL TEXT, TipoBcoDados TEXT, porta TEXT,
  Identificadores TEXT
);
-- BancoDeDados is rewritten to the absolute path of Loja.mdb by the start script.
INSERT INTO empresa (código, Empresa, Fantasia, cgc, Estado, IBGE, Regime, BancoDeDados, TipoBcoDados, Identificadores)
VALUES (1, 'LOJA', 'LOJA', '11.222.333/0001-81', 'SP', '3550308', '1', 'Loja.mdb', 'ACCESS', '');
