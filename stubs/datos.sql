-- Sample rows to try the import with: catalogue items, a user (1) with a cargo in company 1,
-- an active commission rule and three documents.
INSERT INTO cat_catalogo VALUES (1, 'INV-001', 'C-001', 'Tornillo', 1500, 10);
INSERT INTO cat_catalogo VALUES (2, 'INV-002', 'C-002', 'Tuerca', 800, 10);
INSERT INTO cat_catalogo VALUES (3, 'INV-003', 'C-003', 'Arandela', 300, 20);
INSERT INTO seg_usuario VALUES (1, 1, 5);
INSERT INTO com_comision VALUES (1, 1, 5, 10, 12.5);
INSERT INTO com_comision VALUES (2, 0, 5, 10, 40);
INSERT INTO doc_documento VALUES (1, 'FAC', '100', 'FAC-100');
INSERT INTO doc_documento VALUES (2, 'PED-N', '200', 'PED-N-200');
INSERT INTO doc_documento VALUES (3, 'FAC', '10', 'FAC-10');
