-- Schema and sample data of the services database (the Access database that the form opens through
-- OleDb). The build turns it into Datos.mdb with sqlite3: sqlite3 Datos.mdb < Datos.sql
CREATE TABLE Servicios (idServicio INTEGER, Codigo_de_Servicio INTEGER, Nombre_de_Servicio TEXT, Seccion INTEGER,
  Margen_porcentaje REAL, Precio_de_Servicio REAL, Impuesto_porcentaje REAL, Impuesto_porcentaje_2 REAL,
  Duracion INTEGER, Mostrar_en_caja INTEGER NOT NULL DEFAULT -1, Posicion_imagen INTEGER, Color TEXT, Imagen TEXT,
  Bloqueada INTEGER DEFAULT 0, Categoria_descuento INTEGER, Codigo_PLU TEXT, Impuesto INTEGER, Margen REAL,
  Precio_sin_impuesto REAL, Precio_de_servicio_2 REAL, Fecha_del_ultimo_precio TEXT, observaciones TEXT, Desarrollo TEXT);
CREATE TABLE Servicios_Eliminados AS SELECT * FROM Servicios WHERE 0;
CREATE TABLE Cajas (Codigo_de_Servicio INTEGER, Seccion_de_la_caja INTEGER);
CREATE TABLE Secciones (Codigo_de_Seccion INTEGER, Nombre_de_Seccion TEXT);
CREATE TABLE Servicios_Familias (ID INTEGER, Seccion INTEGER, Posicion INTEGER, Imagen TEXT, Color TEXT, Nombre TEXT, Descripcion TEXT);
CREATE TABLE Configuracion (Modificar_Dis_Hijos INTEGER, Mostrar_Huerfanos INTEGER);
CREATE TABLE PARAMETROS (Decimales_Precio INTEGER, ver_segundo_impuesto BOOLEAN, Margen_AutoCalculo INTEGER, Margen_Auto TEXT,
  ImagenFondo TEXT, ImagenCaja TEXT, Color_Ventana TEXT);
CREATE TABLE Clientes (Codigo_de_Cliente INTEGER, NIF TEXT);
CREATE TABLE Empresa (imagen TEXT);
CREATE TABLE salud (disco TEXT, procesador TEXT);
CREATE TABLE Traducciones (Formulario TEXT, Control TEXT, Texto TEXT);

INSERT INTO Secciones VALUES (1, 'Peluquería'), (2, 'Estética'), (3, 'Uñas');
INSERT INTO Servicios_Familias VALUES (1, 1, 1, '', '', 'Peluquería', 'Corte, color y peinado'),
  (2, 2, 2, '', '-16744320', 'Estética', 'Tratamientos de piel'), (3, 3, 3, '', '', 'Uñas', 'Manicura y pedicura');
INSERT INTO Servicios (idServicio, Codigo_de_Servicio, Nombre_de_Servicio, Seccion, Margen_porcentaje, Precio_de_Servicio,
  Impuesto_porcentaje, Impuesto_porcentaje_2, Duracion, Mostrar_en_caja, Posicion_imagen, Color, Imagen, observaciones, Desarrollo) VALUES
  (1, 1, 'Corte señora', 1, 30, 18.5, 21, 0, 45, -1, 0, '', '', '', ''),
  (2, 2, 'Corte caballero', 1, 30, 12, 21, 0, 30, -1, 1, '-16776961', '', '', ''),
  (3, 3, 'Tinte', 1, 40, 35, 21, 0, 90, -1, 2, '', '', '', ''),
  (4, 4, 'Limpieza facial', 2, 35, 40, 21, 0, 60, -1, 0, '', '', '', ''),
  (5, 5, 'Depilación piernas', 2, 35, 25.75, 21, 0, 40, 0, 1, '', '', '', ''),
  (6, 6, 'Manicura', 3, 25, 15, 21, 0, 30, -1, 0, '', '', '', '');
INSERT INTO Cajas VALUES (1, 1), (2, 1), (3, 1), (4, 2), (5, 2), (6, 3);
INSERT INTO Configuracion VALUES (0, 0);
INSERT INTO PARAMETROS VALUES (2, 1, 0, '', '', '', '');
INSERT INTO Clientes VALUES (1, 'DISCO1PROC1');
INSERT INTO Empresa VALUES ('');
INSERT INTO salud VALUES ('DISCO1', 'PROC1');
INSERT INTO Traducciones VALUES ('frm_Principal', 'lblTitulo', 'Services'), ('frm_Principal', 'cmdNuevo', 'New'),
  ('frm_Principal', 'cmdBuscar', 'Search'), ('frm_Principal', 'cmdEliminar', 'Delete');
