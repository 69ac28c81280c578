-- Stand-in for the host's database: the tables and columns the plug-in reads and writes.
DROP TABLE IF EXISTS istanza, proc_parametro, ist_parametro, ist_aventetitolo, ist_referente, soggetto, sog_indirizzo, sog_attributo, dz_belfiore;

CREATE TABLE dz_belfiore (
    idbelfiore varchar(4) PRIMARY KEY,
    denominazione varchar(100) NOT NULL,
    provincia varchar(2),
    preferiti integer NOT NULL DEFAULT 0
);

CREATE TABLE istanza (
    oidistanza integer PRIMARY KEY,
    oidprocedimento integer NOT NULL,
    codiceistanza varchar(50),
    oggetto text,
    protocollo varchar(50),
    dataprotocollo varchar(10),          -- dd/MM/yyyy
    datainizio varchar(10),
    datafine varchar(10),
    statoistanza varchar(50),
    esito varchar(50),
    idbelfiore varchar(4)
);

CREATE TABLE proc_parametro (
    oidproc_parametro integer PRIMARY KEY,
    oidprocedimento integer NOT NULL,
    nomeparametro varchar(100),
    segnalibro varchar(100)
);

CREATE TABLE ist_parametro (
    oidist_parametro integer PRIMARY KEY,
    oidistanza integer NOT NULL,
    oidproc_parametro integer NOT NULL,
    valoreparametro text,
    datariferimento bigint,              -- yyyyMMdd
    annotazioni text
);

CREATE TABLE soggetto (
    oidsoggetto integer PRIMARY KEY,
    personafisica integer NOT NULL DEFAULT 0,
    ragionesociale varchar(200),
    cognome varchar(100),
    nome varchar(100),
    codicefiscale varchar(16),
    partitaiva varchar(11)
);

CREATE TABLE ist_aventetitolo (
    oidistanza integer NOT NULL,
    ordinalerichiedente integer NOT NULL,
    titoloreale varchar(100),
    oidsoggetto integer,
    rappresentanza varchar(100),
    oidsoggettorappresentato integer,
    PRIMARY KEY (oidistanza, ordinalerichiedente)
);

CREATE TABLE ist_referente (
    oidistanza integer NOT NULL,
    ordinalereferente integer NOT NULL,
    funzionereferente varchar(100),
    oidsoggetto integer,
    PRIMARY KEY (oidistanza, ordinalereferente)
);

CREATE TABLE sog_indirizzo (
    oidsoggetto integer NOT NULL,
    tipoindirizzo varchar(50) NOT NULL,
    archiviaconnome varchar(300),
    indirizzo varchar(200),
    civico varchar(20),
    cap varchar(5),
    idbelfiorecomune varchar(4),
    idbelfiorestato varchar(4),
    PRIMARY KEY (oidsoggetto, tipoindirizzo)
);

CREATE TABLE sog_attributo (
    oidsoggetto integer NOT NULL,
    tagsoggetto varchar(100) NOT NULL,
    valoreattributo varchar(300),
    PRIMARY KEY (oidsoggetto, tagsoggetto)
);
