-- SAT.mdb: one row per CF-e issued; flag '2' marks a cancelled one.
CREATE TABLE PedidosSAT (contador INTEGER, pedido INTEGER, flag TEXT, nCFe INTEGER, Valor MONEY);
