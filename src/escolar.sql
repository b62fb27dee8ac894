-- The escolar database as the form uses it: its tables and the procedures it calls. Batches are
-- separated by GO and run on SQL Server and on its stand-in (stubs/ServidorSql) alike.

CREATE TABLE Dependencias (
    id_dependencia VARCHAR(3) NOT NULL PRIMARY KEY,
    entidad VARCHAR(100) NOT NULL
)
GO
-- clave_grado: L licenciatura, PS posgrado, T técnica.
CREATE TABLE Carreras (
    clave_carrera VARCHAR(5) NOT NULL PRIMARY KEY,
    carrera VARCHAR(100) NOT NULL,
    clave_grado VARCHAR(2) NOT NULL,
    id_dependencia VARCHAR(3) NOT NULL
)
GO
-- How many levels (periods) each study plan of a faculty has.
CREATE TABLE PlanesEstudio (
    id_dependencia VARCHAR(3) NOT NULL,
    clave_carrera VARCHAR(5) NOT NULL,
    clave_plan_estudios INT NOT NULL,
    clave_area_especializacion INT NOT NULL,
    niveles INT NOT NULL,
    PRIMARY KEY (id_dependencia, clave_carrera, clave_plan_estudios, clave_area_especializacion)
)
GO
CREATE TABLE Alumnos (
    clave_unica INT NOT NULL PRIMARY KEY,
    nombre VARCHAR(50) NOT NULL,
    apellido_paterno VARCHAR(50) NOT NULL,
    apellido_materno VARCHAR(50) NOT NULL,
    sexo CHAR(1)
)
GO
-- A student in a career: generation, plan, current level, status and overall average.
CREATE TABLE AlumnosCarreras (
    clave_unica INT NOT NULL,
    clave_carrera VARCHAR(5) NOT NULL,
    generacion INT NOT NULL,
    clave_plan_estudios INT NOT NULL,
    clave_area_especializacion INT NOT NULL,
    nivel INT NOT NULL,
    status VARCHAR(10),
    promedio DECIMAL(4,2),
    PRIMARY KEY (clave_unica, clave_carrera)
)
GO
CREATE TABLE CiclosEscolares (
    clave_ciclo_escolar INT NOT NULL PRIMARY KEY,
    ciclo_escolar VARCHAR(9) NOT NULL
)
GO
-- A student's average in one school cycle ("2019-2020").
CREATE TABLE PromediosCiclo (
    clave_unica INT NOT NULL,
    clave_carrera VARCHAR(5) NOT NULL,
    ciclo_escolar VARCHAR(9) NOT NULL,
    promedio DECIMAL(4,2) NOT NULL,
    PRIMARY KEY (clave_unica, clave_carrera, ciclo_escolar)
)
GO
-- The saved lists of best averages.
CREATE TABLE AlumnosPromedioTOP10 (
    clave_unica INT NOT NULL,
    clave_carrera VARCHAR(5) NOT NULL,
    generacion INT NOT NULL,
    ciclo_escolar VARCHAR(9) NOT NULL,
    promedio DECIMAL(4,2) NOT NULL,
    PRIMARY KEY (clave_unica, clave_carrera, ciclo_escolar)
)
GO

-- The students of a grade with an average in a cycle.
CREATE PROCEDURE Regresa_DatosAlumnosxCiclo_TOP10 @claveGrado VARCHAR(2), @ciclo VARCHAR(9) AS
SELECT pc.clave_unica, pc.clave_carrera, pc.promedio
FROM PromediosCiclo pc
JOIN Carreras c ON c.clave_carrera = pc.clave_carrera
WHERE c.clave_grado = @claveGrado AND pc.ciclo_escolar = @ciclo;
GO
-- The students of a grade whose average in a cycle is at or above the minimum, by career, best first.
CREATE PROCEDURE PromedioAlumnosxCicloEscolar @claveGrado VARCHAR(2), @ciclo VARCHAR(9), @promedioMin FLOAT AS
SELECT c.id_dependencia, a.clave_unica, a.nombre, a.apellido_paterno, a.apellido_materno, c.clave_carrera, c.carrera,
       pc.promedio, ac.generacion, d.entidad, a.sexo, ac.status, ac.clave_plan_estudios, ac.clave_area_especializacion, ac.nivel
FROM PromediosCiclo pc
JOIN AlumnosCarreras ac ON ac.clave_unica = pc.clave_unica AND ac.clave_carrera = pc.clave_carrera
JOIN Alumnos a ON a.clave_unica = pc.clave_unica
JOIN Carreras c ON c.clave_carrera = pc.clave_carrera
JOIN Dependencias d ON d.id_dependencia = c.id_dependencia
WHERE c.clave_grado = @claveGrado AND pc.ciclo_escolar = @ciclo AND pc.promedio >= @promedioMin
ORDER BY c.clave_carrera, pc.promedio DESC, a.clave_unica;
GO
-- The students of a grade and generation.
CREATE PROCEDURE Regresa_DatosAlumnosxGeneracion_TOP10 @generacion INT, @claveGrado VARCHAR(2) AS
SELECT ac.clave_unica, ac.clave_carrera, ac.generacion
FROM AlumnosCarreras ac
JOIN Carreras c ON c.clave_carrera = ac.clave_carrera
WHERE c.clave_grado = @claveGrado AND ac.generacion = @generacion;
GO
-- The students of a grade and generation with their overall average, by career, best first.
CREATE PROCEDURE PromedioAlumnos @claveGrado VARCHAR(2), @generacion INT AS
SELECT c.id_dependencia, a.clave_unica, a.nombre, a.apellido_paterno, a.apellido_materno, c.clave_carrera, c.carrera,
       ac.promedio, ac.generacion, d.entidad, a.sexo, ac.status, ac.clave_plan_estudios, ac.clave_area_especializacion, ac.nivel
FROM AlumnosCarreras ac
JOIN Alumnos a ON a.clave_unica = ac.clave_unica
JOIN Carreras c ON c.clave_carrera = ac.clave_carrera
JOIN Dependencias d ON d.id_dependencia = c.id_dependencia
WHERE c.clave_grado = @claveGrado AND ac.generacion = @generacion
ORDER BY c.clave_carrera, ac.promedio DESC, a.clave_unica;
GO
-- Saves a student in a list. The first column of the row it returns is 1, or -1 when the student
-- already stands in that career's list for that cycle, and so is not saved.
CREATE PROCEDURE Inserta_AlumnosPromedioTOP10 @clave_unica INT, @carrera VARCHAR(5), @generacion INT, @ciclo VARCHAR(9),
       @promedio DECIMAL(4,2) AS
SELECT CASE WHEN EXISTS (SELECT 1 FROM AlumnosPromedioTOP10
                         WHERE clave_unica = @clave_unica AND clave_carrera = @carrera AND ciclo_escolar = @ciclo)
            THEN -1 ELSE 1 END AS resultado;
INSERT INTO AlumnosPromedioTOP10 (clave_unica, clave_carrera, generacion, ciclo_escolar, promedio)
SELECT @clave_unica, @carrera, @generacion, @ciclo, @promedio
WHERE NOT EXISTS (SELECT 1 FROM AlumnosPromedioTOP10
                  WHERE clave_unica = @clave_unica AND clave_carrera = @carrera AND ciclo_escolar = @ciclo);
GO
