-- The Case database (PostgreSQL). CaseDoc.DBSchemaVersion must match schema_version.
CREATE TABLE schema_version (version integer NOT NULL);
INSERT INTO schema_version VALUES (1);

CREATE TABLE cases (
    id serial PRIMARY KEY,
    reference text NOT NULL UNIQUE,
    title text NOT NULL
);

CREATE TABLE documents (
    id serial PRIMARY KEY,
    case_id integer NOT NULL REFERENCES cases (id),
    title text NOT NULL,
    file_path text NOT NULL UNIQUE,
    version integer NOT NULL DEFAULT 1,
    saved_by text,
    saved_on timestamp
);
