-- Stand-in for the company database: the masters, the messages, and the order and purchase rows
-- that the aggregation form sums.
CREATE TABLE m_msg    (msg_no int PRIMARY KEY, msg text NOT NULL);
CREATE TABLE m_tenpo  (kaisya int, code bigint, name text NOT NULL, PRIMARY KEY (kaisya, code));
CREATE TABLE m_bumon  (kaisya int, code bigint, name text NOT NULL, PRIMARY KEY (kaisya, code));
CREATE TABLE m_siire  (kaisya int, code bigint, name text NOT NULL, PRIMARY KEY (kaisya, code));
CREATE TABLE m_maker  (kaisya int, code bigint, name text NOT NULL, PRIMARY KEY (kaisya, code));
CREATE TABLE m_kisetu (kaisya int, code bigint, name text NOT NULL, PRIMARY KEY (kaisya, code));
CREATE TABLE m_systm  (kaisya int PRIMARY KEY, hajime int NOT NULL, sime int NOT NULL);
CREATE TABLE m_sname  (kaisya int, main int, sub bigint, name text NOT NULL, value1 numeric NOT NULL DEFAULT 0,
                       PRIMARY KEY (kaisya, main, sub));
-- t_hacyu: orders, t_siire: purchases (入荷); hdate is yyyyMMdd.
CREATE TABLE t_hacyu (hdate int NOT NULL, tenpo bigint NOT NULL, syohn bigint NOT NULL DEFAULT 0,
    daibunrui bigint NOT NULL DEFAULT 0, bunrui bigint NOT NULL DEFAULT 0, bumon bigint NOT NULL,
    siire bigint NOT NULL, maker bigint NOT NULL, class bigint NOT NULL DEFAULT 0, tanto bigint NOT NULL DEFAULT 0,
    tokui bigint NOT NULL DEFAULT 0, regi bigint NOT NULL DEFAULT 0, hinban text NOT NULL DEFAULT '',
    color bigint NOT NULL DEFAULT 0, size bigint NOT NULL DEFAULT 0, kisetu bigint NOT NULL DEFAULT 0,
    kosu numeric NOT NULL, dkei numeric NOT NULL);
CREATE TABLE t_siire (LIKE t_hacyu INCLUDING DEFAULTS);
