-- One sale (account 1) for the example: two pieces of the service good at 5 + 1 VAT and one tea
-- at 10 + 2 VAT, paid 24 in cash, with invoice 1. For a database made by Settings' New base.
INSERT INTO goods (Code, Name, Name2, Measure1, PriceOut1, TaxGroup) VALUES ('2', 'Tea', 'Tea', 'pcs.', 10, 1);
INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, PriceOut, VATOut, Date, LotID)
  VALUES (2, 1, 1, 1, 1, 1, 2, -1, 5, 1, '2026-01-15', 1), (2, 1, 2, 1, 1, 1, 1, -1, 10, 2, '2026-01-15', 1);
INSERT INTO payments (OperType, Acct, PartnerID, Qtty, Mode, Sign, Date, EndDate, Type, ObjectID, UserID)
  VALUES (2, 1, 1, 24, 1, 1, '2026-01-15', '2026-01-15', 1, 1, 1);
INSERT INTO documents (OperType, Acct, DocumentType, InvoiceNumber, InvoiceDate, TaxDate) VALUES (2, 1, 0, '1', '2026-01-15', '2026-01-15');
