-- Small data for the tests and for a try, loaded after src/escolar.sql. Faculty 015, cycle
-- 2021-2022: a generation 2019 student is expected at level 5, a generation 2020 one at level 3,
-- and Posgrado's plan has 4 levels.
INSERT INTO Dependencias (id_dependencia, entidad) VALUES ('015', 'Facultad de Ingeniería')
GO
INSERT INTO Carreras (clave_carrera, carrera, clave_grado, id_dependencia) VALUES
    ('101', 'Ingeniería Civil', 'L', '015'),
    ('102', 'Ingeniería en Sistemas', 'L', '015'),
    ('501', 'Maestría en Ingeniería', 'PS', '015')
GO
INSERT INTO PlanesEstudio (id_dependencia, clave_carrera, clave_plan_estudios, clave_area_especializacion, niveles) VALUES
    ('015', '101', 1, 0, 10),
    ('015', '102', 1, 0, 10),
    ('015', '501', 1, 0, 4)
GO
INSERT INTO CiclosEscolares (clave_ciclo_escolar, ciclo_escolar) VALUES
    (1, '2019-2020'),
    (2, '2020-2021'),
    (3, '2021-2022')
GO
INSERT INTO Alumnos (clave_unica, nombre, apellido_paterno, apellido_materno, sexo) VALUES
    (1001, 'Ana', 'López', 'Pérez', 'F'),
    (1002, 'Bruno', 'Díaz', 'Ruiz', 'M'),
    (1003, 'Carla', 'Méndez', 'Soto', 'F'),
    (1004, 'David', 'Núñez', 'Vega', 'M'),
    (1005, 'Elena', 'Ortiz', 'Ramos', 'F'),
    (1006, 'Fernando', 'Gil', 'Cano', 'M'),
    (2001, 'Gabriela', 'Ríos', 'Luna', 'F')
GO
-- 1003 is behind the level of its generation.
INSERT INTO AlumnosCarreras (clave_unica, clave_carrera, generacion, clave_plan_estudios, clave_area_especializacion, nivel, status, promedio) VALUES
    (1001, '101', 2019, 1, 0, 5, 'REGULAR', 9.20),
    (1002, '101', 2019, 1, 0, 5, 'REGULAR', 9.70),
    (1003, '101', 2019, 1, 0, 4, 'REGULAR', 9.50),
    (1004, '101', 2020, 1, 0, 3, 'REGULAR', 8.90),
    (1005, '102', 2019, 1, 0, 5, 'REGULAR', 8.00),
    (1006, '102', 2020, 1, 0, 3, 'REGULAR', 9.10),
    (2001, '501', 2019, 1, 0, 4, 'REGULAR', 9.60)
GO
-- With a minimum of 8.50: 1004 stands exactly at it, 1005 below it.
INSERT INTO PromediosCiclo (clave_unica, clave_carrera, ciclo_escolar, promedio) VALUES
    (1001, '101', '2021-2022', 9.40),
    (1002, '101', '2021-2022', 10.00),
    (1003, '101', '2021-2022', 9.80),
    (1004, '101', '2021-2022', 8.50),
    (1005, '102', '2021-2022', 8.40),
    (1006, '102', '2021-2022', 9.10),
    (2001, '501', '2021-2022', 9.60)
GO
