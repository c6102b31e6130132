-- The application's users, profiles and their links (only the columns the MFA code reads),
-- and the MFA tables.

CREATE TABLE utilizadores (
    id    serial PRIMARY KEY,
    login text NOT NULL UNIQUE,
    email text
);

CREATE TABLE perfis (
    id           serial PRIMARY KEY,
    id_aplicacao integer NOT NULL,
    nome         text NOT NULL
);

CREATE TABLE utilizador_perfis (
    id_utilizador integer NOT NULL REFERENCES utilizadores,
    id_perfil     integer NOT NULL REFERENCES perfis,
    PRIMARY KEY (id_utilizador, id_perfil)
);

-- One row per user with MFA on; secret_key is NULL for the e-mail method.
CREATE TABLE utilizador_mfa (
    fk_utilizador integer PRIMARY KEY REFERENCES utilizadores,
    secret_key    text,
    metodo        text NOT NULL,
    activated_at  timestamp NOT NULL,
    last_used_at  timestamp
);

-- fk_utilizador of a global decision is its author, 0 when the author is no known login.
CREATE TABLE utilizador_mfa_log (
    id            serial PRIMARY KEY,
    fk_utilizador integer NOT NULL,
    log_date      timestamp NOT NULL,
    event_type    text NOT NULL,
    success       boolean NOT NULL,
    notes         text,
    ip_address    text,
    user_agent    text
);

CREATE TABLE utilizador_mfa_excecao (
    id             serial PRIMARY KEY,
    fk_utilizador  integer NOT NULL REFERENCES utilizadores,
    data_expiracao timestamp NOT NULL,
    motivo         text NOT NULL,
    concedido_por  text NOT NULL,
    deleted_on     timestamp
);

CREATE TABLE mfa_perfil_obrigatorio (
    id_perfil      integer PRIMARY KEY REFERENCES perfis,
    is_obrigatorio boolean NOT NULL
);
