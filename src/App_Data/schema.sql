-- The document register's tables. Text columns hold '' rather than NULL, dates are 'DD.MM.YYYY' text,
-- nmestonah holds the register number as digits, and file bodies are bytea.

CREATE TABLE login9 (
    key text PRIMARY KEY,
    text text NOT NULL DEFAULT '',
    psw text NOT NULL DEFAULT '',
    webo boolean NOT NULL DEFAULT false,
    parent text NOT NULL DEFAULT '',
    viv boolean NOT NULL DEFAULT true,
    usv numeric NOT NULL DEFAULT 0,
    nono numeric NOT NULL DEFAULT 0
);

CREATE TABLE login10 (
    usv numeric NOT NULL,
    text text NOT NULL DEFAULT '',
    kl boolean NOT NULL DEFAULT false
);

CREATE TABLE usebases (
    nono numeric NOT NULL,
    naim text NOT NULL DEFAULT '',
    vib boolean NOT NULL DEFAULT false,
    nn numeric NOT NULL
);

CREATE TABLE rekv (
    nn numeric PRIMARY KEY,
    naim text NOT NULL DEFAULT '',
    pre1 text NOT NULL DEFAULT '',
    pre2 text NOT NULL DEFAULT '',
    pre3 text NOT NULL DEFAULT '',
    pos1 text NOT NULL DEFAULT '',
    pos2 text NOT NULL DEFAULT '',
    pos3 text NOT NULL DEFAULT ''
);

CREATE TABLE nast (
    fstream boolean NOT NULL DEFAULT false
);

CREATE TABLE vx (
    nom numeric PRIMARY KEY,
    org numeric NOT NULL,
    nmestonah text NOT NULL,
    datt0 text NOT NULL DEFAULT '',
    nosit text NOT NULL DEFAULT '',
    tip text NOT NULL DEFAULT '',
    otpr text NOT NULL DEFAULT '',
    nish text NOT NULL DEFAULT '',
    datish0 text NOT NULL DEFAULT '',
    pol text NOT NULL DEFAULT '',
    dop5 text NOT NULL DEFAULT '',
    tema text NOT NULL DEFAULT '',
    dop6 text NOT NULL DEFAULT '',
    dapo0 text NOT NULL DEFAULT '',
    dresol0 text NOT NULL DEFAULT '',
    dop4 text NOT NULL DEFAULT '',
    nashin text NOT NULL DEFAULT '',
    nashdat0 text NOT NULL DEFAULT '',
    dkk0 text NOT NULL DEFAULT '',
    ktr boolean NOT NULL DEFAULT false,
    period numeric NOT NULL DEFAULT 0,
    dsnk0 text NOT NULL DEFAULT '',
    otmet text NOT NULL DEFAULT '',
    mestonah text NOT NULL DEFAULT '',
    dop1 text NOT NULL DEFAULT '',
    dop2 text NOT NULL DEFAULT '',
    dop3 text NOT NULL DEFAULT '',
    foto2 text NOT NULL DEFAULT '',
    pop1 text NOT NULL DEFAULT '',
    pop2 text NOT NULL DEFAULT '',
    pop3 text NOT NULL DEFAULT '',
    pop4 text NOT NULL DEFAULT '',
    pop5 text NOT NULL DEFAULT ''
);

CREATE TABLE ish (
    nomis numeric PRIMARY KEY,
    org numeric NOT NULL,
    nmestonah text NOT NULL,
    datt0 text NOT NULL DEFAULT '',
    vxnom text NOT NULL DEFAULT '',
    dvxo0 text NOT NULL DEFAULT '',
    nosit text NOT NULL DEFAULT '',
    tip text NOT NULL DEFAULT '',
    pol text NOT NULL DEFAULT '',
    nvxpol text NOT NULL DEFAULT '',
    dpol0 text NOT NULL DEFAULT '',
    otprav text NOT NULL DEFAULT '',
    ispol text NOT NULL DEFAULT '',
    namdok text NOT NULL DEFAULT '',
    tema text NOT NULL DEFAULT '',
    mestonah text NOT NULL DEFAULT '',
    dsk0 text NOT NULL DEFAULT '',
    kon boolean NOT NULL DEFAULT false,
    period numeric NOT NULL DEFAULT 0,
    datisp0 text NOT NULL DEFAULT '',
    dop1 text NOT NULL DEFAULT '',
    dop2 text NOT NULL DEFAULT '',
    dop3 text NOT NULL DEFAULT '',
    dop4 text NOT NULL DEFAULT '',
    dop5 text NOT NULL DEFAULT '',
    dop6 text NOT NULL DEFAULT '',
    foto2 text NOT NULL DEFAULT '',
    doppol1 text NOT NULL DEFAULT '',
    doppol2 text NOT NULL DEFAULT '',
    doppol3 text NOT NULL DEFAULT '',
    doppol4 text NOT NULL DEFAULT '',
    pop1 text NOT NULL DEFAULT '',
    pop2 text NOT NULL DEFAULT '',
    pop3 text NOT NULL DEFAULT '',
    pop4 text NOT NULL DEFAULT '',
    pop5 text NOT NULL DEFAULT ''
);

CREATE TABLE vnu (
    nomis numeric PRIMARY KEY,
    org numeric NOT NULL,
    nmestonah text NOT NULL,
    datt0 text NOT NULL DEFAULT '',
    vxnom text NOT NULL DEFAULT '',
    tip text NOT NULL DEFAULT '',
    pol text NOT NULL DEFAULT '',
    otprav text NOT NULL DEFAULT '',
    ispol text NOT NULL DEFAULT '',
    dapo0 text NOT NULL DEFAULT '',
    nosit text NOT NULL DEFAULT '',
    tema text NOT NULL DEFAULT '',
    mestonah text NOT NULL DEFAULT '',
    dsk0 text NOT NULL DEFAULT '',
    kon boolean NOT NULL DEFAULT false,
    period numeric NOT NULL DEFAULT 0,
    datisp0 text NOT NULL DEFAULT '',
    dop1 text NOT NULL DEFAULT '',
    dop2 text NOT NULL DEFAULT '',
    dop3 text NOT NULL DEFAULT '',
    dop4 text NOT NULL DEFAULT '',
    dop5 text NOT NULL DEFAULT '',
    dop6 text NOT NULL DEFAULT '',
    foto2 text NOT NULL DEFAULT '',
    poluch text NOT NULL DEFAULT '',
    pop1 text NOT NULL DEFAULT '',
    pop2 text NOT NULL DEFAULT '',
    pop3 text NOT NULL DEFAULT '',
    pop4 text NOT NULL DEFAULT '',
    pop5 text NOT NULL DEFAULT ''
);

CREATE TABLE fotvx (
    dopn numeric PRIMARY KEY,
    nnreg numeric NOT NULL,
    put text NOT NULL DEFAULT '',
    foto0 bytea
);

CREATE TABLE fotis (
    dopn numeric PRIMARY KEY,
    nnreg numeric NOT NULL,
    put text NOT NULL DEFAULT '',
    foto0 bytea
);

CREATE TABLE fotvnu (
    dopn numeric PRIMARY KEY,
    nnreg numeric NOT NULL,
    put text NOT NULL DEFAULT '',
    foto0 bytea
);

CREATE TABLE vxpril (
    nono numeric PRIMARY KEY,
    nomm numeric NOT NULL,
    pdf text NOT NULL DEFAULT '',
    foto0 bytea
);

CREATE TABLE vnpril (
    nono numeric PRIMARY KEY,
    nomm numeric NOT NULL,
    pdf text NOT NULL DEFAULT '',
    foto0 bytea
);

CREATE TABLE avxof (
    dopn numeric PRIMARY KEY,
    nnreg numeric NOT NULL,
    foto1 text NOT NULL DEFAULT '',
    foto0 bytea
);

CREATE TABLE aisof (
    dopn numeric PRIMARY KEY,
    nnreg numeric NOT NULL,
    foto1 text NOT NULL DEFAULT '',
    foto0 bytea
);

CREATE TABLE avnof (
    dopn numeric PRIMARY KEY,
    nnreg numeric NOT NULL,
    foto1 text NOT NULL DEFAULT '',
    foto0 bytea
);

CREATE TABLE filevx (
    nom numeric PRIMARY KEY,
    foto0 bytea
);

CREATE TABLE fileis (
    nomis numeric PRIMARY KEY,
    foto0 bytea
);

CREATE TABLE filevnu (
    nomis numeric PRIMARY KEY,
    foto0 bytea
);
