-- Sample data for the example host, applied after galmelio/db/schema.sql.
INSERT INTO utilizadores (login, email) VALUES
    ('admin', 'admin@escola.example'),
    ('ana.silva', 'ana.silva@escola.example'),
    ('rui.costa', 'rui.costa@escola.example'),
    ('marta.dias', 'marta.dias@escola.example');

INSERT INTO perfis (id_aplicacao, nome) VALUES
    (1, 'Administrador'),
    (1, 'Docente'),
    (1, 'Aluno'),
    (1, 'Secretaria');

INSERT INTO utilizador_perfis (id_utilizador, id_perfil) VALUES
    (1, 1), (2, 2), (3, 3), (4, 3), (4, 4);
