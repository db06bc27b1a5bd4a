-- Schema of Base\Mascotas.accdb, made on first open when the database file is missing.
CREATE TABLE Mascotas (
    ID INTEGER PRIMARY KEY,
    Codcliente INTEGER,
    CentroCodigo TEXT,
    Nombre TEXT,
    Identificacion TEXT,
    FechaNacimiento TEXT,
    Especie TEXT,
    Peso TEXT,
    Alzada TEXT,
    Raza TEXT,
    Color TEXT,
    Sexo TEXT,
    TipoPel TEXT,
    FechaAlta TEXT,
    Alergias TEXT,
    Enfermedades TEXT,
    Notas TEXT,
    Foto1 TEXT DEFAULT '',
    Foto2 TEXT DEFAULT '',
    Foto3 TEXT DEFAULT '',
    Foto4 TEXT DEFAULT '',
    Foto5 TEXT DEFAULT '',
    Foto6 TEXT DEFAULT ''
);

CREATE VIEW Mascota AS
SELECT ID AS id_mascota, Codcliente AS id_cliente, Nombre AS nombre, Identificacion AS identificacion,
    FechaNacimiento AS fechanac, Especie AS especie, Raza AS raza, Peso AS peso, Alzada AS alzada,
    Color AS pelocolor, TipoPel AS tipopelo, Sexo AS sexo, NULL AS oropel, FechaAlta AS fechaalta,
    Alergias AS alergias, Enfermedades AS enfermedades, Notas AS notas, Foto1 AS foto1, Foto2 AS foto2,
    Foto3 AS foto3, Foto4 AS foto4, Foto5 AS foto5, Foto6 AS foto6
FROM Mascotas;

CREATE TABLE Razas (ID INTEGER PRIMARY KEY, Comentario TEXT);
INSERT INTO Razas (Comentario) VALUES ('Mestizo'), ('Labrador'), ('Pastor alemán'), ('Siamés'), ('Persa');

-- Colours of each form, by its full name, and whether its records may be modified, by its name.
CREATE TABLE Formularios (
    NombreCompleto TEXT,
    Nombre TEXT,
    ColorTextBox TEXT,
    ColorFoco TEXT,
    ColorResalto TEXT,
    ColorFondo TEXT,
    Modificar INTEGER
);
INSERT INTO Formularios VALUES ('App.Mascotas.frm_Principal', 'frm_Principal', '#F8FFF0', '#FFFFC0', '#D0E8FF', '#E8F0F8', 1);

-- Size of the program's windows.
CREATE TABLE Dimensiones (Ancho REAL, Alto REAL);
INSERT INTO Dimensiones VALUES (1024, 700);

-- Texts of a form's controls, by form name and control name.
CREATE TABLE Traducciones (Formulario TEXT, Control TEXT, Texto TEXT);

-- Saved commands: each Sentencia takes the words after its Nombre as parameters.
CREATE TABLE ConsultasGuardadas (Nombre TEXT PRIMARY KEY, Sentencia TEXT);
INSERT INTO ConsultasGuardadas VALUES ('GUR_MASCOTA', 'DELETE FROM Mascotas WHERE ID = ?');
