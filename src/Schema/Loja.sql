-- The company database (empresa.BancoDeDados).
CREATE TABLE operação (códigooperação INTEGER PRIMARY KEY, descrOperação TEXT);
INSERT INTO operação VALUES (1, 'VENDA'), (2, 'RETIRADA'), (3, 'NOTA');

CREATE TABLE usuario (idUsuario INTEGER PRIMARY KEY, usuario TEXT);
INSERT INTO usuario VALUES (1, 'ADM');

CREATE TABLE permissao (idusuario INTEGER, idfuncao INTEGER, alteracao BIT, Exclusao BIT, Consulta BIT);

CREATE TABLE vendedores (código INTEGER PRIMARY KEY, nome TEXT);

CREATE TABLE status (NFCe INTEGER);

CREATE TABLE documentos (documento TEXT, descrição TEXT, insererecebimento BIT, receberpago BIT);

-- Tipo holds the codes frmFormasPagtoDireto looks up: DIN, CTD, CTC, CHE, PIX, DEP, TRF, OUTROS.
CREATE TABLE formapagto (
  código INTEGER PRIMARY KEY, DescriçãoPagto TEXT, Tipo TEXT, InsereRecebimento BIT,
  ReceberPago BIT, Documento INTEGER, valor MONEY
);
-- The standard methods, named as frmFormasPagtoDireto lists them (TelaRecebimento lists these rows).
INSERT INTO formapagto (código, DescriçãoPagto, Tipo) VALUES (1, 'DINHEIRO', 'DIN'), (2, 'CARTÃO DÉBITO', 'CTD'),
  (3, 'CARTÃO CRÉDITO', 'CTC'), (4, 'CHEQUE', 'CHE'), (5, 'PIX', 'PIX'), (6, 'DEPOSITO', 'DEP'),
  (7, 'TRANSFERÊNCIA', 'TRF'), (8, 'OUTROS', 'OUTROS');

-- Order header; its item lines are in itenspedido.
CREATE TABLE pedidos (
  número INTEGER PRIMARY KEY, data DATETIME, cliente INTEGER, valor MONEY, desconto MONEY,
  obs TEXT, operação INTEGER, status TEXT, cupom BIT, comanda TEXT, CPF TEXT, chave TEXT,
  Motivo TEXT, numnota TEXT, faturaemissão DATETIME
);

CREATE TABLE itenspedido (
  número INTEGER, item INTEGER, produto TEXT, descrição TEXT, qte MONEY, valor MONEY,
  desconto MONEY
);

-- Till entries; Documento and Pedidos hold the order número.
CREATE TABLE caixa (
  lançamento INTEGER, Data DATETIME, DC TEXT, Banco TEXT, Agência TEXT, Vencto DATETIME,
  Recebimento TEXT, Movto TEXT, Documento INTEGER, Pedidos INTEGER, Valor MONEY, Obs TEXT,
  Credenciadora TEXT, Autorização TEXT
);

-- Stock movements; numdoc holds the order número.
CREATE TABLE movimento (lançamento INTEGER, data DATETIME, numdoc INTEGER, produto TEXT, qte MONEY);

CREATE TABLE produtos (
  estoque_codigo TEXT PRIMARY KEY, estoque_descrição TEXT, estoque_descrição2 TEXT,
  estoque_memo TEXT, estoque_referência TEXT, estoque_unidade TEXT, estoque_CodBarras TEXT,
  NCM TEXT, cest TEXT, SitTributária TEXT, CSTPis TEXT, CSTCofins TEXT, tributo MONEY,
  saídas MONEY
);

CREATE TABLE clientes (
  codigocliente INTEGER PRIMARY KEY, razaosocial TEXT, CgcCpf TEXT, Email TEXT, Pessoa TEXT,
  Rg_inscr TEXT
);

-- tipo 1 is the customer's main address.
CREATE TABLE endereços (
  codigocliente INTEGER, tipo INTEGER, Rua TEXT, Numero TEXT, Complemento TEXT, Bairro TEXT,
  Cidade TEXT, Estado TEXT, CEP TEXT, CodMunicípio TEXT
);

CREATE TABLE estados (sigla TEXT PRIMARY KEY, Icms MONEY, AliqInterna MONEY, FCP MONEY);
-- The 27 UFs, so NFC-e export finds the invoice's state (rates are filled in by the shop).
INSERT INTO estados (sigla) VALUES ('AC'), ('AL'), ('AM'), ('AP'), ('BA'), ('CE'), ('DF'), ('ES'), ('GO'),
  ('MA'), ('MG'), ('MS'), ('MT'), ('PA'), ('PB'), ('PE'), ('PI'), ('PR'), ('RJ'), ('RN'), ('RO'), ('RR'),
  ('RS'), ('SC'), ('SE'), ('SP'), ('TO');

-- Invoices; modelo "65" is NFC-e.
CREATE TABLE fatura (
  número TEXT, modelo TEXT, natureza TEXT, tipo TEXT, emissão DATETIME, saída DATETIME,
  cliente INTEGER, pedido TEXT, seupedido TEXT, cidade TEXT, estado TEXT, cpf TEXT, obs TEXT,
  flag TEXT, chave TEXT, recibo TEXT, protocolo TEXT, motivo TEXT, status TEXT,
  qtevolume MONEY DEFAULT 0, pesobruto MONEY DEFAULT 0, totalnota MONEY DEFAULT 0, totalprodutos MONEY DEFAULT 0, desconto MONEY DEFAULT 0,
  despesa MONEY DEFAULT 0, frete MONEY DEFAULT 0, baseicms MONEY DEFAULT 0, valoricms MONEY DEFAULT 0, basesubst MONEY DEFAULT 0,
  icmsubst MONEY DEFAULT 0, valoripi MONEY DEFAULT 0, vIPIDevolvido MONEY DEFAULT 0, vFCPST MONEY DEFAULT 0, vFCPSTRet MONEY DEFAULT 0,
  vFCPUFDest MONEY DEFAULT 0, vICMSUFDest MONEY DEFAULT 0, vICMSUFRemet MONEY DEFAULT 0, vTotTrib MONEY DEFAULT 0, IBS_vIBS MONEY DEFAULT 0,
  CBSTot_vCBS MONEY DEFAULT 0, IBSCBS_vBCIBSCBS MONEY DEFAULT 0
);

CREATE TABLE itensnota (
  número TEXT, tipo TEXT, item INTEGER, Código TEXT, Descrição TEXT, Cfop TEXT, CEST TEXT,
  Sittributária TEXT, SitTribIpi TEXT, CSTPis TEXT, CSTCofins TEXT, PedidoCompra TEXT,
  ItemCompra TEXT, Qtde MONEY, Unitário MONEY, Total MONEY, desconto MONEY, RateioFrete MONEY,
  RateioDespesas MONEY, Imposto MONEY, BaseIcms MONEY, PercIcms MONEY, ValIcms MONEY,
  PercRedBaseIcms MONEY, BaseIcmsSubst MONEY, MargemIcmsSubst MONEY, ValorIcmsSubst MONEY,
  BaseIpi MONEY, PerIpi MONEY, ValIpi MONEY, ValPis MONEY, ValCofins MONEY,
  pIPIDevolvido MONEY, vIPIDevolvido MONEY, vBCFCPST MONEY, pFCPST MONEY, vFCPST MONEY,
  vBCFCPSTRet MONEY, vFCPSTRet MONEY, vFCPUFDest MONEY, IBSUF_pIBSUF MONEY,
  IBSUF_vIBSUF MONEY, IBSMun_pIBSMun MONEY, IBSMun_vIBSMun MONEY, CBS_pCBS MONEY,
  CBS_vCBS MONEY
);
