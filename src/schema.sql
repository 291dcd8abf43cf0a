-- Esquema de la base de datos de ControlDeHoras (MariaDB).
--
-- Se carga una vez en cada entorno, con la base de datos ya creada:
--   mariadb intranet      < src/schema.sql
--   mariadb Preproduccion < src/schema.sql
-- Las tablas del programa van sin cualificar y quedan en la base de datos de la carga. Las que el
-- programa lee como murano.<tabla> se crean en la base de datos murano. Todo usa IF NOT EXISTS e
-- INSERT IGNORE, así que cargarlo otra vez no cambia nada.
--
-- Banderas: TINYINT sin ancho (TINYINT(1) llega al programa como Boolean y el código las compara
-- con números). Fechas: DATE; fecha y hora: DATETIME. Los ids que BBDD.ultimo_id lee de
-- information_schema son AUTO_INCREMENT.

SET NAMES utf8mb4;

-- Modo SQL sin ONLY_FULL_GROUP_BY: varias consultas agrupan por una columna y leen otras que no
-- están en el GROUP BY.
SET GLOBAL sql_mode = 'STRICT_TRANS_TABLES,ERROR_FOR_DIVISION_BY_ZERO,NO_AUTO_CREATE_USER,NO_ENGINE_SUBSTITUTION';
SET SESSION sql_mode = 'STRICT_TRANS_TABLES,ERROR_FOR_DIVISION_BY_ZERO,NO_AUTO_CREATE_USER,NO_ENGINE_SUBSTITUTION';

-- ---------------------------------------------------------------------------------------------
-- Organización
-- ---------------------------------------------------------------------------------------------

-- cod_empresa_murano: código de la empresa en el ERP; 1003 es el que el programa toma cuando la
-- empresa no tiene fila.
CREATE TABLE IF NOT EXISTS empresas (
    id_empresa INT NOT NULL AUTO_INCREMENT,
    empresa VARCHAR(100) NOT NULL,
    cod_empresa VARCHAR(10) NOT NULL,
    id_empresa_padre INT NULL,
    id_delegacion_central INT NULL,
    cod_empresa_murano INT NOT NULL DEFAULT 1003,
    PRIMARY KEY (id_empresa),
    KEY (cod_empresa)
);

CREATE TABLE IF NOT EXISTS delegaciones (
    id_delegacion INT NOT NULL AUTO_INCREMENT,
    delegacion VARCHAR(100) NOT NULL,
    id_empresa INT NOT NULL,
    is_permitido_crear_asuntos TINYINT NOT NULL DEFAULT 0,
    PRIMARY KEY (id_delegacion)
);

CREATE TABLE IF NOT EXISTS relacion_empleado_delegacion (
    cod_empleado INT NOT NULL,
    id_delegacion INT NOT NULL,
    is_predeterminada TINYINT NOT NULL DEFAULT 0,
    PRIMARY KEY (cod_empleado, id_delegacion)
);

CREATE TABLE IF NOT EXISTS centros_trabajo (
    id_centro_trabajo INT NOT NULL AUTO_INCREMENT,
    centro_trabajo VARCHAR(100) NOT NULL,
    cod_ct_asesoria VARCHAR(20) NULL,
    cod_empresa VARCHAR(10) NULL,
    id_delegacion INT NULL,
    permitir_todas_horas TINYINT NOT NULL DEFAULT 0,
    dividir_horas_extras TINYINT NOT NULL DEFAULT 0,
    PRIMARY KEY (id_centro_trabajo)
);

CREATE TABLE IF NOT EXISTS cuentas_cotizacion (
    id_cuenta_cotizacion INT NOT NULL AUTO_INCREMENT,
    cuenta_cotizacion VARCHAR(50) NOT NULL,
    id_empresa INT NOT NULL,
    id_delegacion INT NULL,
    tipo_cc VARCHAR(10) NULL,
    PRIMARY KEY (id_cuenta_cotizacion)
);

CREATE TABLE IF NOT EXISTS centros_cotizacion (
    id_centro_cotizacion INT NOT NULL AUTO_INCREMENT,
    centro_cotizacion VARCHAR(100) NOT NULL,
    cod_empresa VARCHAR(10) NULL,
    id_cuenta_cotizacion INT NULL,
    murano_CodigoEmpresa INT NULL,
    murano_CodigoProveedor VARCHAR(20) NULL,
    PRIMARY KEY (id_centro_cotizacion)
);

-- ---------------------------------------------------------------------------------------------
-- Empleados y contratos
-- ---------------------------------------------------------------------------------------------

CREATE TABLE IF NOT EXISTS empleados (
    cod_empleado INT NOT NULL,
    nombre VARCHAR(100) NOT NULL,
    apellidos VARCHAR(100) NOT NULL,
    nombre_completo VARCHAR(200) NULL,
    email VARCHAR(100) NULL,
    cod_RRHH VARCHAR(20) NULL,
    tlf_empleado VARCHAR(20) NULL,
    is_activo_doraemon TINYINT NULL,
    PRIMARY KEY (cod_empleado),
    KEY (email)
);

CREATE TABLE IF NOT EXISTS historico_contratos (
    id_historico_contrato INT NOT NULL AUTO_INCREMENT,
    cod_empleado INT NOT NULL,
    f_alta DATE NOT NULL,
    f_baja DATE NULL,
    porcentaje_jornada DECIMAL(5,2) NULL,
    id_centro_cotizacion INT NULL,
    id_contrato VARCHAR(10) NULL,
    d_i CHAR(1) NULL,
    h CHAR(1) NULL,
    id_subcontrato INT NULL,
    PRIMARY KEY (id_historico_contrato),
    KEY (cod_empleado)
);

CREATE TABLE IF NOT EXISTS contratos_centros_trabajo (
    id_historico_contrato INT NOT NULL,
    id_centro_trabajo INT NOT NULL,
    f_inicio DATE NOT NULL,
    f_fin DATE NULL,
    PRIMARY KEY (id_historico_contrato, id_centro_trabajo, f_inicio)
);

CREATE TABLE IF NOT EXISTS contratos (
    cod_contrato VARCHAR(10) NOT NULL,
    nc_xlsx VARCHAR(100) NULL,
    jornada VARCHAR(50) NULL,
    duracion VARCHAR(50) NULL,
    PRIMARY KEY (cod_contrato)
);

CREATE TABLE IF NOT EXISTS tipos_retribucion (
    id_tipo_retribucion INT NOT NULL AUTO_INCREMENT,
    cod_retribucion VARCHAR(10) NULL,
    PRIMARY KEY (id_tipo_retribucion)
);

-- Coste por contrato y periodo; 0 o NULL en un coste significa "sin dato".
CREATE TABLE IF NOT EXISTS historico_contratos_condiciones (
    id_historico_contrato INT NOT NULL,
    f_ini_condicion DATE NOT NULL,
    f_fin_condicion DATE NULL,
    coste_hn DECIMAL(10,2) NULL,
    coste_hen DECIMAL(10,2) NULL,
    coste_hef DECIMAL(10,2) NULL,
    PRIMARY KEY (id_historico_contrato, f_ini_condicion)
);

CREATE TABLE IF NOT EXISTS historico_condicionesPeriodos_defecto (
    f_inicio DATE NOT NULL,
    f_fin DATE NULL,
    G_R CHAR(1) NOT NULL,
    d_i CHAR(1) NOT NULL,
    coste_hn DECIMAL(10,2) NULL,
    coste_hen DECIMAL(10,2) NULL,
    coste_hef DECIMAL(10,2) NULL,
    PRIMARY KEY (f_inicio, G_R, d_i)
);

-- ---------------------------------------------------------------------------------------------
-- Calendarios y horas de convenio
-- ---------------------------------------------------------------------------------------------

CREATE TABLE IF NOT EXISTS tipos_dia (
    id_tipo_dia INT NOT NULL,
    descripcion VARCHAR(50) NOT NULL,
    is_laborable TINYINT NOT NULL DEFAULT 0,
    PRIMARY KEY (id_tipo_dia)
);

CREATE TABLE IF NOT EXISTS dias_semana (
    id_dia_semana INT NOT NULL,
    nombre_corto CHAR(1) NOT NULL,
    id_tipo_dia INT NOT NULL,
    PRIMARY KEY (id_dia_semana)
);

-- Un registro por día.
CREATE TABLE IF NOT EXISTS fechas (
    fecha DATE NOT NULL,
    id_dia_semana INT NOT NULL,
    PRIMARY KEY (fecha)
);

-- Un calendario base por empresa y año.
CREATE TABLE IF NOT EXISTS calendarios_base (
    id_calendario_base INT NOT NULL AUTO_INCREMENT,
    id_empresa INT NOT NULL,
    anyo INT NOT NULL,
    cod_empleado_crea INT NULL,
    fh_creacion DATETIME NULL,
    PRIMARY KEY (id_calendario_base),
    UNIQUE KEY (id_empresa, anyo)
);

-- id_tipo_festivo: 1 nacional (sin centro), 2 del centro, 3 por exceso de jornada.
CREATE TABLE IF NOT EXISTS festivos_convenio (
    id_festivo INT NOT NULL AUTO_INCREMENT,
    fecha DATE NOT NULL,
    id_centro_trabajo INT NULL,
    id_calendario_base INT NULL,
    id_tipo_festivo INT NOT NULL,
    cod_empleado_creacion INT NULL,
    fh_creacion DATETIME NULL,
    PRIMARY KEY (id_festivo),
    KEY (fecha)
);

-- La validación vigente de un centro es la que no tiene cod_empleado_desvalida.
CREATE TABLE IF NOT EXISTS calendarios_validaciones (
    id_centro_trabajo INT NOT NULL,
    anyo INT NOT NULL,
    cod_empleado_valida INT NOT NULL,
    fh_validacion DATETIME NOT NULL,
    cod_empleado_desvalida INT NULL,
    fh_desvalida DATETIME NULL
);

-- Sin id_centro_trabajo es la regla del convenio, que se copia a cada centro.
CREATE TABLE IF NOT EXISTS horas_convenio (
    id_hora_conv INT NOT NULL AUTO_INCREMENT,
    id_centro_trabajo INT NULL,
    id_tipo_dia INT NOT NULL,
    tipo_agrupacion VARCHAR(20) NOT NULL,
    hora_min DECIMAL(5,2) NOT NULL,
    hora_max DECIMAL(5,2) NOT NULL,
    f_ini DATE NOT NULL,
    f_fin DATE NULL,
    cod_empleado_creacion INT NULL,
    fh_creacion DATETIME NULL,
    cod_empleado_mod INT NULL,
    fh_mod DATETIME NULL,
    PRIMARY KEY (id_hora_conv)
);

-- Solo las reglas de días entre semana (id_tipo_dia 1) tienen días.
CREATE TABLE IF NOT EXISTS horas_convenio_dias (
    id_hora_conv INT NOT NULL,
    id_dia_semana INT NOT NULL,
    PRIMARY KEY (id_hora_conv, id_dia_semana)
);

-- ---------------------------------------------------------------------------------------------
-- Tipos de horas
-- ---------------------------------------------------------------------------------------------

CREATE TABLE IF NOT EXISTS agrupacion_tipos_horas (
    id_agrupacion_horas INT NOT NULL,
    agrupacion VARCHAR(50) NOT NULL,
    tipo_agrupacion VARCHAR(20) NOT NULL,
    agrupacion_precio VARCHAR(20) NOT NULL,
    PRIMARY KEY (id_agrupacion_horas)
);

-- campo_vista es el nombre de la casilla de horas de NuevoParte_form.
CREATE TABLE IF NOT EXISTS tipos_horas (
    id_tipo_hora INT NOT NULL,
    descripcion VARCHAR(50) NOT NULL,
    campo_vista VARCHAR(50) NOT NULL,
    id_agrupacion_tipo_hora INT NOT NULL,
    orden INT NOT NULL,
    is_permitida_mtto TINYINT NOT NULL DEFAULT 0,
    is_permitida_generica TINYINT NOT NULL DEFAULT 0,
    PRIMARY KEY (id_tipo_hora)
);

-- ---------------------------------------------------------------------------------------------
-- Asuntos y subasuntos
-- ---------------------------------------------------------------------------------------------

CREATE TABLE IF NOT EXISTS estados_asuntos (
    estado_asunto_libro VARCHAR(50) NOT NULL,
    is_permitido_picar_horas TINYINT NOT NULL DEFAULT 0,
    PRIMARY KEY (estado_asunto_libro)
);

CREATE TABLE IF NOT EXISTS divisiones (
    id_division INT NOT NULL AUTO_INCREMENT,
    division VARCHAR(100) NOT NULL,
    PRIMARY KEY (id_division)
);

CREATE TABLE IF NOT EXISTS asuntos (
    id_asunto INT NOT NULL AUTO_INCREMENT,
    asunto VARCHAR(50) NOT NULL,
    estado_asunto_libro VARCHAR(50) NULL,
    id_division INT NULL,
    mtto_nobita TINYINT NOT NULL DEFAULT 0,
    is_permitido_picar_horas TINYINT NOT NULL DEFAULT 0,
    id_asunto_equiv_borrar_sustituir INT NULL,
    id_delegacion_libro_asuntos INT NULL,
    id_delegacion_proxima INT NULL,
    f_cierre DATE NULL,
    PRIMARY KEY (id_asunto)
);

-- subasunto 0 es el subasunto base del asunto.
CREATE TABLE IF NOT EXISTS subasuntos (
    id_subasunto INT NOT NULL AUTO_INCREMENT,
    id_asunto INT NOT NULL,
    subasunto INT NOT NULL DEFAULT 0,
    nombre_subasunto VARCHAR(100) NULL,
    descripcion TEXT NULL,
    siglas_prev VARCHAR(5) NOT NULL DEFAULT '',
    siglas_post VARCHAR(5) NOT NULL DEFAULT '',
    id_delegacion INT NULL,
    PRIMARY KEY (id_subasunto),
    KEY (id_asunto)
);

-- Sin filas para un asunto, vale la lista genérica (o la de mantenimiento).
CREATE TABLE IF NOT EXISTS asuntos_tipos_horas_permitidas (
    id_asunto INT NOT NULL,
    id_tipo_hora_permitida INT NULL,
    id_agrupacion_hora INT NULL,
    KEY (id_asunto)
);

CREATE TABLE IF NOT EXISTS historico_tareas (
    id_historico_tarea INT NOT NULL AUTO_INCREMENT,
    id_subasunto INT NOT NULL,
    PRIMARY KEY (id_historico_tarea),
    KEY (id_subasunto)
);

-- ---------------------------------------------------------------------------------------------
-- Picajes y partes de horas
-- ---------------------------------------------------------------------------------------------

CREATE TABLE IF NOT EXISTS partes_horas (
    id_parte_hora INT NOT NULL AUTO_INCREMENT,
    fh_parte_hora DATE NOT NULL,
    id_empleado_parte INT NOT NULL,
    PRIMARY KEY (id_parte_hora),
    KEY (id_empleado_parte, fh_parte_hora)
);

-- Cada picaje va con contrato (id_historico_contrato) o solo con el empleado (id_empleado).
CREATE TABLE IF NOT EXISTS historico_picajes (
    id_hist_picaje INT NOT NULL AUTO_INCREMENT,
    id_historico_contrato INT NULL,
    id_empleado INT NULL,
    revision INT NOT NULL DEFAULT 1,
    id_subasunto INT NULL,
    f_picaje DATE NOT NULL,
    observaciones TEXT NULL,
    id_empleado_creacion INT NOT NULL,
    fh_creacion_picaje DATETIME NOT NULL,
    is_pdte_revisar TINYINT NOT NULL DEFAULT 0,
    origen_picaje VARCHAR(20) NULL,
    id_parte_hora INT NULL,
    id_empleado_mod INT NULL,
    fh_mod DATETIME NULL,
    PRIMARY KEY (id_hist_picaje),
    KEY (id_historico_contrato),
    KEY (id_empleado),
    KEY (f_picaje),
    KEY (id_subasunto),
    KEY (id_parte_hora)
);

CREATE TABLE IF NOT EXISTS desglose_picaje (
    id_desglose_picaje INT NOT NULL AUTO_INCREMENT,
    id_historico_picaje INT NOT NULL,
    id_tipo_hora INT NOT NULL,
    horas DOUBLE NOT NULL,
    PRIMARY KEY (id_desglose_picaje),
    UNIQUE KEY (id_historico_picaje, id_tipo_hora)
);

-- Copia de cada picaje antes de editarlo.
CREATE TABLE IF NOT EXISTS historico_picajes_versiones_old (
    id_hist_picaje_versiones_old INT NOT NULL AUTO_INCREMENT,
    id_hist_picaje INT NOT NULL,
    revision INT NOT NULL,
    id_historico_contrato INT NULL,
    id_empleado INT NULL,
    id_subasunto INT NULL,
    f_picaje DATE NOT NULL,
    observaciones TEXT NULL,
    is_pdte_revisar TINYINT NOT NULL DEFAULT 0,
    id_empleado_creacion INT NOT NULL,
    fh_creacion_picaje DATETIME NOT NULL,
    id_empleado_mod INT NULL,
    fh_mod DATETIME NULL,
    origen_picaje VARCHAR(20) NULL,
    id_parte_hora INT NULL,
    PRIMARY KEY (id_hist_picaje_versiones_old),
    KEY (id_hist_picaje)
);

CREATE TABLE IF NOT EXISTS desglose_picaje_versiones_old (
    id_historico_picaje_versiones_old INT NOT NULL,
    id_tipo_hora INT NOT NULL,
    horas DOUBLE NOT NULL,
    PRIMARY KEY (id_historico_picaje_versiones_old, id_tipo_hora)
);

-- Picajes borrados y sus versiones anteriores: mismas columnas y orden que las tablas de origen,
-- más quién borró y cuándo.
CREATE TABLE IF NOT EXISTS historico_picajes_borrados (
    id_hist_picaje INT NOT NULL,
    id_historico_contrato INT NULL,
    id_empleado INT NULL,
    revision INT NOT NULL DEFAULT 1,
    id_subasunto INT NULL,
    f_picaje DATE NOT NULL,
    observaciones TEXT NULL,
    id_empleado_creacion INT NOT NULL,
    fh_creacion_picaje DATETIME NOT NULL,
    is_pdte_revisar TINYINT NOT NULL DEFAULT 0,
    origen_picaje VARCHAR(20) NULL,
    id_parte_hora INT NULL,
    id_empleado_mod INT NULL,
    fh_mod DATETIME NULL,
    id_empleado_borra INT NOT NULL,
    fh_borrado DATETIME NOT NULL,
    PRIMARY KEY (id_hist_picaje)
);

CREATE TABLE IF NOT EXISTS desglose_picaje_borrado (
    id_desglose_picaje INT NOT NULL,
    id_historico_picaje INT NOT NULL,
    id_tipo_hora INT NOT NULL,
    horas DOUBLE NOT NULL,
    PRIMARY KEY (id_desglose_picaje),
    KEY (id_historico_picaje)
);

CREATE TABLE IF NOT EXISTS historico_picajes_versiones_old_borradas (
    id_hist_picaje_versiones_old INT NOT NULL,
    id_hist_picaje INT NOT NULL,
    revision INT NOT NULL,
    id_historico_contrato INT NULL,
    id_empleado INT NULL,
    id_subasunto INT NULL,
    f_picaje DATE NOT NULL,
    observaciones TEXT NULL,
    is_pdte_revisar TINYINT NOT NULL DEFAULT 0,
    id_empleado_creacion INT NOT NULL,
    fh_creacion_picaje DATETIME NOT NULL,
    id_empleado_mod INT NULL,
    fh_mod DATETIME NULL,
    origen_picaje VARCHAR(20) NULL,
    id_parte_hora INT NULL,
    PRIMARY KEY (id_hist_picaje_versiones_old),
    KEY (id_hist_picaje)
);

CREATE TABLE IF NOT EXISTS desglose_picaje_versiones_old_borradas (
    id_historico_picaje_versiones_old INT NOT NULL,
    id_tipo_hora INT NOT NULL,
    horas DOUBLE NOT NULL,
    PRIMARY KEY (id_historico_picaje_versiones_old, id_tipo_hora)
);

-- ---------------------------------------------------------------------------------------------
-- Alertas
-- ---------------------------------------------------------------------------------------------

CREATE TABLE IF NOT EXISTS alertas_picajes (
    cod_alerta CHAR(1) NOT NULL,
    descripcion VARCHAR(100) NOT NULL,
    PRIMARY KEY (cod_alerta)
);

-- Nivel de una alerta: 1 nada, 2 alerta visual, 3 mensaje de alerta, 4 bloqueo.
CREATE TABLE IF NOT EXISTS estados_picajes (
    id_estado_picaje INT NOT NULL,
    estado_picaje VARCHAR(50) NOT NULL,
    PRIMARY KEY (id_estado_picaje)
);

-- Nivel elegido por cada empleado para cada alerta.
CREATE TABLE IF NOT EXISTS empleados_estados_alertas_picajes (
    id INT NOT NULL AUTO_INCREMENT,
    cod_empleado INT NOT NULL,
    cod_alerta CHAR(1) NOT NULL,
    id_estado_alerta INT NOT NULL DEFAULT 3,
    id_empleado_mod INT NULL,
    fh_mod DATETIME NULL,
    PRIMARY KEY (id),
    UNIQUE KEY (cod_empleado, cod_alerta)
);

-- ---------------------------------------------------------------------------------------------
-- Permisos (id_modulo 10 es este programa)
-- ---------------------------------------------------------------------------------------------

CREATE TABLE IF NOT EXISTS permissions (
    id INT NOT NULL AUTO_INCREMENT,
    slug VARCHAR(100) NOT NULL,
    id_modulo INT NOT NULL,
    PRIMARY KEY (id)
);

CREATE TABLE IF NOT EXISTS permission_user (
    permission_id INT NOT NULL,
    user_id INT NOT NULL,
    PRIMARY KEY (permission_id, user_id)
);

CREATE TABLE IF NOT EXISTS role_user (
    role_id INT NOT NULL,
    user_id INT NOT NULL,
    PRIMARY KEY (role_id, user_id)
);

CREATE TABLE IF NOT EXISTS permission_role (
    permission_id INT NOT NULL,
    role_id INT NOT NULL,
    PRIMARY KEY (permission_id, role_id)
);

-- ---------------------------------------------------------------------------------------------
-- Registro
-- ---------------------------------------------------------------------------------------------

CREATE TABLE IF NOT EXISTS log_picajes (
    id_empleado INT NULL,
    id_historico_picaje INT NULL,
    fh_log DATETIME NOT NULL,
    tipo_mensaje VARCHAR(20) NOT NULL,
    mensaje TEXT NOT NULL,
    motivo TEXT NULL
);

-- ---------------------------------------------------------------------------------------------
-- Subcontratas y ETT
-- ---------------------------------------------------------------------------------------------

CREATE TABLE IF NOT EXISTS etts_contrato_pedido (
    id_contrato_ett INT NOT NULL AUTO_INCREMENT,
    id_centro_cotizacion INT NOT NULL,
    id_codigoPedidoMurano VARCHAR(50) NULL,
    id_empresaMatriz INT NULL,
    fecha_contrato DATE NULL,
    fecha_fin_contrato_prevista DATE NULL,
    horas_previstas DECIMAL(10,2) NULL,
    PRIMARY KEY (id_contrato_ett),
    KEY (id_centro_cotizacion)
);

CREATE TABLE IF NOT EXISTS fr_puestos (
    id_puesto INT NOT NULL AUTO_INCREMENT,
    puesto_pt VARCHAR(100) NULL,
    PRIMARY KEY (id_puesto)
);

-- Copia de las tablas del ERP que el programa lee en la base de datos murano.
CREATE DATABASE IF NOT EXISTS murano;

CREATE TABLE IF NOT EXISTS murano.murano_Proveedores (
    CodigoEmpresa INT NOT NULL,
    CodigoProveedor VARCHAR(20) NOT NULL,
    IdProveedor VARCHAR(50) NOT NULL,
    RazonSocial VARCHAR(100) NOT NULL,
    PRIMARY KEY (CodigoEmpresa, CodigoProveedor),
    KEY (IdProveedor)
);

-- estado 0: pedido abierto.
CREATE TABLE IF NOT EXISTS murano.murano_CabeceraPedidoProveedor (
    IdPedidoPro VARCHAR(50) NOT NULL,
    CodigoEmpresa INT NOT NULL,
    EjercicioPedido INT NOT NULL,
    SeriePedido VARCHAR(10) NOT NULL DEFAULT '',
    NumeroPedido INT NOT NULL,
    CodigoProveedor VARCHAR(20) NOT NULL,
    estado TINYINT NOT NULL DEFAULT 0,
    PRIMARY KEY (IdPedidoPro)
);

-- ---------------------------------------------------------------------------------------------
-- Datos de referencia que el código busca por valores fijos
-- ---------------------------------------------------------------------------------------------

-- Empresa 1: la que el programa toma cuando no hay otra elegida.
INSERT IGNORE INTO empresas (id_empresa, empresa, cod_empresa, id_empresa_padre, id_delegacion_central, cod_empresa_murano) VALUES
    (1, 'Empresa principal', '1', NULL, NULL, 1001);

INSERT IGNORE INTO tipos_dia (id_tipo_dia, descripcion, is_laborable) VALUES
    (1, 'Entre semana', 1),
    (2, 'Fin de semana', 0),
    (3, 'Festivo', 0);

INSERT IGNORE INTO dias_semana (id_dia_semana, nombre_corto, id_tipo_dia) VALUES
    (1, 'L', 1),
    (2, 'M', 1),
    (3, 'X', 1),
    (4, 'J', 1),
    (5, 'V', 1),
    (6, 'S', 2),
    (7, 'D', 2);

-- Todos los días de 2010 a 2050; id_dia_semana 1 es el lunes.
INSERT IGNORE INTO fechas (fecha, id_dia_semana)
SELECT d.fecha, WEEKDAY(d.fecha) + 1
FROM (
    SELECT DATE_ADD('2010-01-01', INTERVAL (u.n + 10 * t.n + 100 * c.n + 1000 * m.n + 10000 * dm.n) DAY) AS fecha
    FROM (SELECT 0 AS n UNION ALL SELECT 1 UNION ALL SELECT 2 UNION ALL SELECT 3 UNION ALL SELECT 4
          UNION ALL SELECT 5 UNION ALL SELECT 6 UNION ALL SELECT 7 UNION ALL SELECT 8 UNION ALL SELECT 9) AS u,
         (SELECT 0 AS n UNION ALL SELECT 1 UNION ALL SELECT 2 UNION ALL SELECT 3 UNION ALL SELECT 4
          UNION ALL SELECT 5 UNION ALL SELECT 6 UNION ALL SELECT 7 UNION ALL SELECT 8 UNION ALL SELECT 9) AS t,
         (SELECT 0 AS n UNION ALL SELECT 1 UNION ALL SELECT 2 UNION ALL SELECT 3 UNION ALL SELECT 4
          UNION ALL SELECT 5 UNION ALL SELECT 6 UNION ALL SELECT 7 UNION ALL SELECT 8 UNION ALL SELECT 9) AS c,
         (SELECT 0 AS n UNION ALL SELECT 1 UNION ALL SELECT 2 UNION ALL SELECT 3 UNION ALL SELECT 4
          UNION ALL SELECT 5 UNION ALL SELECT 6 UNION ALL SELECT 7 UNION ALL SELECT 8 UNION ALL SELECT 9) AS m,
         (SELECT 0 AS n UNION ALL SELECT 1) AS dm
) AS d
WHERE d.fecha <= '2050-12-31';

-- Grupos de horas. Ids fijos en el código: 1 normales; 2 y 4 no se pueden picar en festivo;
-- 5 y 6 solo en festivo.
INSERT IGNORE INTO agrupacion_tipos_horas (id_agrupacion_horas, agrupacion, tipo_agrupacion, agrupacion_precio) VALUES
    (1, 'Normales', 'Convencionales', 'Convencionales'),
    (2, 'Extras', 'Extras', 'Extras'),
    (3, 'Ausencias y permisos', 'Convencionales', 'Convencionales'),
    (4, 'Extras mantenimiento', 'Extras', 'Extras'),
    (5, 'Festivas', 'Extras', 'Festivas'),
    (6, 'Festivas mantenimiento', 'Extras', 'Festivas');

-- Los 19 tipos de horas; los informes usan estos ids.
INSERT IGNORE INTO tipos_horas (id_tipo_hora, descripcion, campo_vista, id_agrupacion_tipo_hora, orden, is_permitida_mtto, is_permitida_generica) VALUES
    (1, 'Normales', 'h_normales', 1, 1, 1, 1),
    (2, 'Extras', 'h_extras', 2, 2, 0, 1),
    (3, 'Festivos', 'h_festivos', 5, 3, 0, 1),
    (4, 'Extras mantenimiento', 'h_extras_mantenimiento', 4, 4, 1, 0),
    (5, 'Extras nocturnas', 'h_extras_nocturnas', 2, 5, 0, 1),
    (6, 'Nocturnas', 'h_noct', 1, 6, 1, 1),
    (7, 'Incapacidad temporal', 'h_incapac', 3, 7, 1, 1),
    (8, 'Vacaciones', 'h_vacaciones', 3, 8, 1, 1),
    (9, 'Descanso compensado', 'h_compensado', 3, 9, 1, 1),
    (10, 'Consulta médica', 'h_medico', 3, 10, 1, 1),
    (11, 'Alta previa', 'h_altaPrev', 3, 11, 1, 1),
    (12, 'Falta injustificada', 'h_faltaInjust', 3, 12, 1, 1),
    (13, 'Sindicales', 'h_sindicales', 3, 13, 1, 1),
    (14, 'Permiso retribuido', 'h_permRet', 3, 14, 1, 1),
    (15, 'Permiso no retribuido', 'h_permNoRet', 3, 15, 1, 1),
    (16, 'Extras festivos mantenimiento', 'h_extra_fest_mant', 6, 16, 1, 0),
    (17, 'Extras nocturnas mantenimiento', 'h_extra_noct_mant', 4, 17, 1, 0),
    (18, 'Huelga', 'h_huelga', 3, 18, 1, 1),
    (19, 'Sanciones', 'h_sanciones', 3, 19, 1, 1);

-- Estados de asunto que el código nombra.
INSERT IGNORE INTO estados_asuntos (estado_asunto_libro, is_permitido_picar_horas) VALUES
    ('Picaje de Horas', 1),
    ('Gastos Delegación', 1),
    ('Gastos Generales', 1),
    ('Cerrado', 1),
    ('Terminado', 1);

INSERT IGNORE INTO alertas_picajes (cod_alerta, descripcion) VALUES
    ('A', 'Horas normales en día festivo'),
    ('B', 'Asunto cerrado'),
    ('C', 'Horas normales por encima del máximo'),
    ('D', 'Horas normales por debajo del mínimo'),
    ('E', 'Empleado sin contrato'),
    ('F', 'Ya hay horas festivas picadas'),
    ('G', 'Día laborable sin horas'),
    ('H', 'Horas extras por debajo del mínimo'),
    ('I', 'Horas extras por encima del máximo'),
    ('J', 'Centro sin horario definido');

INSERT IGNORE INTO estados_picajes (id_estado_picaje, estado_picaje) VALUES
    (1, 'Nada'),
    (2, 'Alerta visual'),
    (3, 'Mensaje de alerta'),
    (4, 'Bloqueo');

-- Permisos que el código comprueba por su slug. Los de una letra y un número dan a un usuario el
-- nivel (estados_picajes) que puede elegir para esa alerta.
INSERT IGNORE INTO permissions (id, slug, id_modulo) VALUES
    (1, '_acceso_nobita', 10),
    (2, '_borrar_subasuntos', 10),
    (3, '_crear_asuntos', 10),
    (4, '_renombrar_subasuntos', 10),
    (5, '_asignar_delegacion', 10),
    (6, '_modificar_estado_alertas', 10),
    (11, 'a1', 10), (12, 'a2', 10), (13, 'a3', 10), (14, 'a4', 10),
    (21, 'b1', 10), (22, 'b2', 10), (23, 'b3', 10), (24, 'b4', 10),
    (31, 'c1', 10), (32, 'c2', 10), (33, 'c3', 10), (34, 'c4', 10),
    (41, 'd1', 10), (42, 'd2', 10), (43, 'd3', 10), (44, 'd4', 10),
    (51, 'e1', 10), (52, 'e2', 10), (53, 'e3', 10), (54, 'e4', 10),
    (61, 'f1', 10), (62, 'f2', 10), (63, 'f3', 10), (64, 'f4', 10),
    (101, 'j1', 10), (102, 'j2', 10), (103, 'j3', 10), (104, 'j4', 10);
