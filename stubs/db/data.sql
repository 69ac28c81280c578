-- Sample data for the stand-in database.
-- Practices: 1 complete; 2 without municipality; 3 with missing data; 4 registered before (its
-- practice code is unknown to a newly started MUTA stand-in); 5 in a municipality with no office.
INSERT INTO dz_belfiore VALUES
    ('F205', 'Milano', 'MI', 1),
    ('B157', 'Brescia', 'BS', 1),
    ('L682', 'Varese', 'VA', 1),
    ('E507', 'Lecco', 'LC', 0),
    ('Z110', 'Francia', NULL, 0);

INSERT INTO soggetto VALUES
    (1, 1, 'Metalli Lombardi S.r.l.', NULL, NULL, '01234567890', '01234567890'),
    (2, 0, NULL, 'Rossi', 'Mario', 'RSSMRA70A01F205X', NULL),
    (3, 1, 'ARPA Lombardia', NULL, NULL, '10100000151', NULL);

INSERT INTO sog_indirizzo VALUES
    (1, 'Sede legale', 'Via Roma 10 - 20121 Milano (MI)', 'Via Roma', '10', '20121', 'F205', NULL),
    (2, 'Residenza', 'Corso Como 5 - 20154 Milano (MI)', 'Corso Como', '5', '20154', 'F205', NULL);

INSERT INTO sog_attributo VALUES
    (2, 'Email PEC', 'mario.rossi@pec.example.it'),
    (3, 'Email PEC', 'arpa@pec.example.it'),
    (3, 'Codice AOO', 'ARPA'),
    (3, 'Codice amministrazione', 'arpa_lom');

INSERT INTO proc_parametro VALUES
    (1, 1, 'Codice pratica', 'codice_pratica'),
    (2, 1, 'Codice MUTA', 'codice_muta'),
    (3, 1, 'Codice integrazione', 'codice_integrazione'),
    (4, 1, 'Interoperabilità', 'interoperabilita');

INSERT INTO istanza VALUES
    (1, 1, 'AUA-2026-001', 'Autorizzazione unica ambientale per scarichi ed emissioni in atmosfera', '1234', '15/11/2026', '15/11/2026', NULL, 'Aperta', NULL, 'F205'),
    (2, 1, 'AUA-2026-002', 'Rinnovo autorizzazione scarichi', '1240', '13/11/2026', '13/11/2026', NULL, 'Aperta', NULL, NULL),
    (3, 1, 'AUA-2026-003', NULL, NULL, NULL, '14/11/2026', NULL, 'Aperta', NULL, 'F205'),
    (4, 1, 'AUA-2026-004', 'Modifica sostanziale emissioni', '2026/1190', '02/11/2026', '02/11/2026', NULL, 'Aperta', NULL, 'F205'),
    (5, 1, 'AUA-2026-005', 'Autorizzazione impatto acustico', '1251', '15/11/2026', '15/11/2026', NULL, 'Aperta', NULL, 'B157');

INSERT INTO ist_parametro VALUES
    (101, 1, 1, '', NULL, NULL), (102, 1, 2, '', NULL, NULL), (103, 1, 3, '', NULL, NULL), (104, 1, 4, '', NULL, NULL),
    (201, 2, 1, '', NULL, NULL), (202, 2, 2, '', NULL, NULL), (203, 2, 3, '', NULL, NULL), (204, 2, 4, '', NULL, NULL),
    (301, 3, 1, '', NULL, NULL), (302, 3, 2, '', NULL, NULL),
    (401, 4, 1, '01234567890-02112026-0900', NULL, NULL), (402, 4, 2, 'MUTA-0000099', NULL, NULL), (403, 4, 3, '', NULL, NULL), (404, 4, 4, '', NULL, NULL),
    (501, 5, 1, '', NULL, NULL), (502, 5, 2, '', NULL, NULL), (503, 5, 3, '', NULL, NULL), (504, 5, 4, '', NULL, NULL);

INSERT INTO ist_aventetitolo VALUES
    (1, 1, 'Proprietario', 1, 'Legale rappresentante', 2),
    (2, 1, 'Proprietario', 1, 'Legale rappresentante', 2),
    (4, 1, 'Proprietario', 1, 'Legale rappresentante', 2),
    (5, 1, 'Proprietario', 1, 'Legale rappresentante', 2);

INSERT INTO ist_referente VALUES
    (1, 1, 'Ente destinatario', 3);
