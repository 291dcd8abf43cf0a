-- Empleados de los usuarios del directorio de ejemplo (seed.ldif) y sus permisos en el módulo 10.
-- desarrollo: todos los permisos del programa; sinpermiso: empleado activo sin _acceso_nobita.
INSERT IGNORE INTO delegaciones (id_delegacion, delegacion, id_empresa, is_permitido_crear_asuntos) VALUES (1, 'Central', 1, 1);
INSERT IGNORE INTO empleados (cod_empleado, nombre, apellidos, nombre_completo, email, is_activo_doraemon) VALUES
    (1, 'Usuario', 'Desarrollo', 'Usuario Desarrollo', 'desarrollo@empresa-ejemplo.example', 1),
    (2, 'Usuario', 'Sin Permiso', 'Usuario Sin Permiso', 'sinpermiso@empresa-ejemplo.example', 1);
INSERT IGNORE INTO relacion_empleado_delegacion (cod_empleado, id_delegacion, is_predeterminada) VALUES (1, 1, 1), (2, 1, 1);
INSERT IGNORE INTO permission_user (permission_id, user_id) SELECT id, 1 FROM permissions WHERE id_modulo = 10;
