CREATE TABLE cat_catalogo (id INTEGER PRIMARY KEY, codigoInventario VARCHAR(50), catalogo_codigo VARCHAR(50), catalogo VARCHAR(200), precioVenta DOUBLE, id_subTipoCatalogo INT);
CREATE TABLE com_comision (id INTEGER PRIMARY KEY, active INT, id_cargo INT, id_subTipoCatalogo INT, descuentoMaximo DOUBLE);
CREATE TABLE doc_documento (id INTEGER PRIMARY KEY, prefijo VARCHAR(20), documento_numero VARCHAR(20), documento_codigo VARCHAR(50));
CREATE TABLE doc_itemDocumento (id INTEGER PRIMARY KEY, id_documento INT, id_catalogo INT, itemDocumento VARCHAR(200), cantidadPlaneado DOUBLE, valorUnitarioPlaneado DOUBLE, porcdto DOUBLE, subtotalPlaneado DOUBLE, porciva DOUBLE, totalPlaneado DOUBLE);
CREATE TABLE seg_usuario (id INTEGER PRIMARY KEY, id_empresa INT, id_cargo INT);
