-- Sample rows a first run needs. Load after db/schema.sql.
-- Allotment dates are relative to the day of loading (CURRENT_DATE + n), so the searchable
-- ones stay at least four days ahead; two more sit on 2018-05-30, the date bloqueos shows.

-- Users: 10000001 is one of the privileged User_CI values the code lists; 20000001 is an
-- ordinary adviser.
INSERT INTO maestro_seguridad.Maestro_Usuarios
    (int_cedula, str_nombre, str_clave, int_rol, bit_status, str_correo, fecha_creacion, str_registro, nomina)
VALUES
    (10000001, 'Ana Pérez', 'clave1', 1, true, 'ana.perez@empresa.example', '2017-01-09 00:00:00', 'carga inicial', true),
    (20000001, 'Luis Gómez', 'clave2', 4, true, 'luis.gomez@empresa.example', '2017-03-15 00:00:00', 'carga inicial', false);

INSERT INTO dbo.Fv_BlqCupos_Aerolineas (id_la, str_descripcion) VALUES
    (1, 'Aerolínea Caribe'),
    (2, 'Vuelos del Sur'),
    (3, 'Línea Andina');

-- Routes; those with id_ruta > 65 are the ones RsvConfig offers, in both currencies
-- (1 Bs.F, 2 USD).
INSERT INTO dbo.Fv_BlqCupos_Rutas
    (id_ruta, str_ruta, str_descripcion, str_hora_salida, str_hora_llegada, dt_reg_fecha, str_registro, str_vuelo, bit_activo, int_la, int_moneda, dc_tarifa)
VALUES
    (1,  'CCS MIA', 'Caracas - Miami',            '08:00', '12:00', '2017-01-10 09:00:00', '10000001', 'AC101', true,  1, 2, 350.00),
    (2,  'CCS PMV', 'Caracas - Porlamar',         '07:00', '07:45', '2017-01-10 09:00:00', '10000001', 'VS201', true,  2, 1, 85.00),
    (3,  'CCS MAR', 'Caracas - Maracaibo',        '06:30', '07:30', '2017-01-10 09:00:00', '10000001', 'LA301', false, 3, 1, 70.00),
    (66, 'CCS PMV', 'Caracas - Porlamar',         '10:00', '10:45', '2018-02-01 09:00:00', '10000001', 'VS205', true,  2, 1, 85.00),
    (67, 'PMV CCS', 'Porlamar - Caracas',         '18:00', '18:45', '2018-02-01 09:00:00', '10000001', 'VS206', true,  2, 1, 85.00),
    (68, 'CCS PTY', 'Caracas - Ciudad de Panamá', '09:30', '11:00', '2018-02-01 09:00:00', '10000001', 'AC110', true,  1, 2, 85.00),
    (69, 'CCS BOG', 'Caracas - Bogotá',           '13:00', '14:30', '2018-02-01 09:00:00', '10000001', 'LA120', true,  3, 2, 120.50);

INSERT INTO dbo.Fv_BloqCupos_CuposxLocalizador
    (id, str_localizador, int_cupos, dt_fecReg, str_registro, int_cuposRest, int_la, dt_fecReserva, str_vuelo, id_ruta, int_moneda,
     comision, iva_tkt, tax_tkt, service_fee, tarifa, total_ftu, Activo)
VALUES
    (1, 'QVA101', 10, CURRENT_DATE - 5, 'Ana Pérez', 10, 2, CURRENT_DATE + 10, 'VS205', 66, 1, 10.00, 10.00, 5.00, 50.00, 85.00, '167.20', true),
    (2, 'QVA102', 8,  CURRENT_DATE - 5, 'Ana Pérez', 8,  1, CURRENT_DATE + 20, 'AC110', 68, 2, 10.00, 0.00,  5.00, 0.00,  85.00, '85.00',  true),
    (3, 'QVA103', 6,  CURRENT_DATE - 5, 'Ana Pérez', 6,  2, CURRENT_DATE + 20, 'VS206', 67, 1, 10.00, 10.00, 5.00, 50.00, 85.00, '167.20', true),
    (4, 'QVA104', 4,  CURRENT_DATE - 5, 'Ana Pérez', 4,  1, CURRENT_DATE + 2,  'AC101', 1,  2, 10.00, 0.00,  5.00, 0.00,  350.00, '350.00', true),
    (5, 'QVA105', 5,  CURRENT_DATE - 5, 'Ana Pérez', 5,  3, CURRENT_DATE + 10, 'LA120', 69, 2, 10.00, 0.00,  5.00, 0.00,  120.50, '120.50', false),
    (6, 'QVA050', 12, '2018-05-01 00:00:00', 'Ana Pérez', 7, 2, '2018-05-30 00:00:00', 'VS201', 2, 1, 10.00, 10.00, 5.00, 50.00, 85.00, '167.20', true),
    (7, 'QVA051', 9,  '2018-05-01 00:00:00', 'Ana Pérez', 9, 1, '2018-05-30 00:00:00', 'AC101', 1, 2, 10.00, 0.00,  5.00, 0.00,  350.00, '350.00', true);

INSERT INTO dbo.FV_BlqCupos_status (id_status, str_estatus, int_tipo) VALUES
    (1, 'Reservado', 1),
    (2, 'Pagado', 1),
    (3, 'Emitido', 1),
    (4, 'Anulado', 1),
    (5, 'Abierta', 2),
    (6, 'Cerrada', 2),
    (7, 'Emitido(Sin Confirmar Pago)', 1),
    (8, 'Emitido(Pago Confirmado)', 1),
    (9, 'Facturado', 1);

INSERT INTO dbo.Fv_BloqCupos_AsesorEmision (int_dni, str_nombre) VALUES (10000001, 'Ana Pérez');

INSERT INTO dbo.Fv_BloqCupos_Parametros (int_horaPago, int_diasReserva, str_grpMailPpl)
VALUES (24, 4, 'grupoventas@empresa.example');

INSERT INTO siprodata.CXCA01 (CXC01, CXC02, CXC03, CXC04, CXC06) VALUES
    ('000123', 'Viajes Ejemplo, C.A.', 'J-12345678-9', '0001234567', 'Av. Principal, Edif. Central, Caracas'),
    ('004560', 'Turismo Demo, S.A.', 'J-98765432-1', NULL, 'Calle 5, Porlamar');

INSERT INTO siprodata.A_BOL002 (BOL01, BOL03, BOL04, BOL13, BOL14, BOL15, BOL19, BOL28) VALUES
    ('0370017042', 'PEREZ/ANA', 'CCS MIA', 350.00, 12.00, 8.00, 100.00, 'QVA104'),
    ('0370017043', 'GOMEZ/LUIS', 'CCS MIA', 350.00, 12.00, 8.00, 362.00, 'QVA104'),
    ('0370017044', 'RODRIGUEZ/MARIA', 'CCS PTY', 85.00, 5.00, 3.50, 90.00, 'QVA102'),
    ('0370017045', 'SUAREZ/PEDRO', 'CCS PTY', 85.00, 5.00, 3.50, 90.00, 'QVA102'),
    ('0370017046', 'MORA/JULIA', 'CCS BOG', 120.50, 7.25, 4.75, 127.75, 'QVA105');

-- Payroll employees not yet registered as users.
INSERT INTO nomdb.ViewEmpleadosQV (CedulaDeIdentidad, Nombres, Apellidos, Email) VALUES
    ('12.345.678', 'María', 'Rodríguez', 'maria.rodriguez@empresa.example'),
    ('9.876.543', 'Pedro', 'Suárez', 'pedro.suarez@empresa.example');

-- Identity columns continue after the ids written above.
SELECT setval(pg_get_serial_sequence('dbo.fv_blqcupos_aerolineas', 'id_la'), max(id_la)) FROM dbo.Fv_BlqCupos_Aerolineas;
SELECT setval(pg_get_serial_sequence('dbo.fv_blqcupos_rutas', 'id_ruta'), max(id_ruta)) FROM dbo.Fv_BlqCupos_Rutas;
SELECT setval(pg_get_serial_sequence('dbo.fv_bloqcupos_cuposxlocalizador', 'id'), max(id)) FROM dbo.Fv_BloqCupos_CuposxLocalizador;
