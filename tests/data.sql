-- The tests' own rows: loaded into the test database before the tests run.
TRUNCATE login9, login10, usebases, rekv, nast, vx, ish, vnu, fotvx, fotis, fotvnu, vxpril, vnpril,
    avxof, aisof, avnof, filevx, fileis, filevnu;

INSERT INTO rekv (nn, naim) VALUES (1, 'Альфа'), (2, 'Бета');

-- A group row (parent '0_'), an unrestricted user, a restricted one, one without web access and one
-- whose rights (usv 3) grant no type.
INSERT INTO login9 (key, text, psw, webo, parent, viv, usv, nono) VALUES
    ('g1', 'Канцелярия', '', false, '0_', true, 0, 0),
    ('u1', 'admin', 'pw1', true, 'g1', false, 1, 0),
    ('u2', 'clerk', 'pw2', true, 'g1', true, 2, 0),
    ('u3', 'blocked', 'pw3', false, 'g1', false, 1, 0),
    ('u4', 'reader', 'pw4', true, 'g1', false, 3, 0);
INSERT INTO login10 (usv, text, kl) VALUES
    (1, 'Входящая корреспонденция', true), (1, 'Исходящая корреспонденция', true), (1, 'Внутренние документы', true),
    (2, 'Входящая корреспонденция', true), (2, 'Исходящая корреспонденция', true);

-- Five incoming documents of organisation 1, and twelve of organisation 2: two pages of its list.
INSERT INTO vx (nom, org, nmestonah, datt0, otpr, tema)
    SELECT n, 1, n::text, '0' || n || '.01.2026', 'Отправитель ' || n, 'Тема ' || n FROM generate_series(1, 5) n;
UPDATE vx SET dsnk0 = '20.01.2026' WHERE nom = 1;
UPDATE vx SET ktr = true, dkk0 = '25.01.2026', period = 1, pol = 'Бухгалтерия', foto2 = 'card.pdf' WHERE nom = 2;
UPDATE vx SET pop1 = 'clerk' WHERE nom = 3;
UPDATE vx SET pop2 = 'Канцелярия' WHERE nom = 4;
UPDATE vx SET tema = 'Уникальная тема' WHERE nom = 5;
INSERT INTO vx (nom, org, nmestonah, datt0, otpr, tema)
    SELECT 100 + n, 2, n::text, '01.02.2026', 'Бета', 'Бета ' || n FROM generate_series(1, 12) n;

INSERT INTO ish (nomis, org, nmestonah, datt0, pol, doppol2, tema, kon, period, datisp0, foto2, pop1) VALUES
    (1, 1, '1', '01.03.2026', 'Минфин', 'Налоговая', 'Ответ', true, 2, '', 'out.doc', 'clerk'),
    (2, 1, '2', '02.03.2026', 'Суд', '', 'Иск', false, 0, '05.03.2026', '', '');
INSERT INTO vnu (nomis, org, nmestonah, datt0, pol, poluch, tema, kon, period, foto2) VALUES
    (1, 1, '1', '01.04.2026', 'Отделы', 'Директор', 'Приказ', false, 3, 'order.doc');

-- Files: the register's scans, attachments and other files, and each record's own file.
INSERT INTO fotvx VALUES (11, 2, 'scan-vx.jpg', '\x0b01'), (12, 5, 'scan-other.jpg', '\x0c01');
INSERT INTO vxpril VALUES (13, 2, 'pril-vx.pdf', '\x0d01');
INSERT INTO avxof VALUES (14, 2, 'other-vx.txt', '\x0e01');
INSERT INTO fotis VALUES (21, 1, 'scan-is.jpg', '\x1501');
INSERT INTO aisof VALUES (22, 1, 'other-is.txt', '\x1601');
INSERT INTO fotvnu VALUES (31, 1, 'scan-vnu.jpg', '\x1f01');
INSERT INTO vnpril VALUES (32, 1, 'Приказ 1, копия.pdf', '\x2001');
INSERT INTO avnof VALUES (33, 1, 'other-vnu.txt', '\x2101');
INSERT INTO filevx VALUES (2, '\x0201');
INSERT INTO fileis VALUES (1, '\x0101');
INSERT INTO filevnu VALUES (1, '\x0301');
