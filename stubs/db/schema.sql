-- Stand-in for the company's Oracle database: the tables the program and its libraries read and write.
DROP TABLE IF EXISTS kaisya, tenpo, tanto, taxmf, bumon, maker, sname, syohn, bainm, baihn, baihn_hist, baisa CASCADE;

CREATE TABLE kaisya (cd int PRIMARY KEY, nm text NOT NULL, teika_zeinuki int NOT NULL, tax_name text NOT NULL, tax_type int NOT NULL,
                     genka_zeinuki int NOT NULL, hasu int NOT NULL, nebiki_hasu int NOT NULL);
CREATE TABLE tenpo (kaisya int, cd int, nm text NOT NULL, PRIMARY KEY (kaisya, cd));
CREATE TABLE tanto (kaisya int, cd bigint, nm text NOT NULL, password int NOT NULL DEFAULT 0, level int NOT NULL DEFAULT 1, PRIMARY KEY (kaisya, cd));
-- rate 1 before the switch date zdate, rate 2 from it (percent)
CREATE TABLE taxmf (kaisya int, cd int, zdate int NOT NULL, ritu1 numeric NOT NULL, ritu2 numeric NOT NULL, PRIMARY KEY (kaisya, cd));
-- uritax: 0 外税, 1 内税, 2 非課税; taxno: the tax master row
CREATE TABLE bumon (kaisya int, cd int, nm text NOT NULL, uritax int NOT NULL, taxno int NOT NULL, PRIMARY KEY (kaisya, cd));
CREATE TABLE maker (kaisya int, cd int, nm text NOT NULL, PRIMARY KEY (kaisya, cd));
-- other names: main 6 size, 8 colour
CREATE TABLE sname (kaisya int, main int, sub bigint, nm text NOT NULL, PRIMARY KEY (kaisya, main, sub));
-- products per store; uritax 9 takes the department's
CREATE TABLE syohn (kaisya int, tenpo int, cd bigint, nm text NOT NULL, hinban text NOT NULL DEFAULT '', bumon int NOT NULL, maker int NOT NULL DEFAULT 0,
                    colono int NOT NULL DEFAULT 0, sizeno int NOT NULL DEFAULT 0, class int NOT NULL DEFAULT 0, uritax int NOT NULL,
                    teika numeric NOT NULL, dkin numeric NOT NULL, dkins numeric NOT NULL, ukin numeric NOT NULL, ukins numeric NOT NULL,
                    deldate int NOT NULL DEFAULT 0, PRIMARY KEY (kaisya, tenpo, cd));
-- reserved selling-price changes: name and start date, details, executed details, price differences
CREATE TABLE bainm (kaisya int, tenpo int, cd int, nm text NOT NULL, strdate int NOT NULL, tanto bigint, tnmtno int, pgmid text,
                    upddate timestamp NOT NULL DEFAULT now(), PRIMARY KEY (kaisya, tenpo, cd));
CREATE TABLE baihn (kaisya int, tenpo int, cd int, gyo int, jan bigint NOT NULL, strdate int NOT NULL,
                    dkin numeric NOT NULL, dkins numeric NOT NULL, ukin numeric NOT NULL, ukins numeric NOT NULL, class int NOT NULL,
                    chkdelete int NOT NULL DEFAULT 0, befor_dkin numeric NOT NULL, befor_dkins numeric NOT NULL, befor_ukin numeric NOT NULL,
                    befor_ukins numeric NOT NULL, befor_teika numeric NOT NULL, tnmtno int, pgmid text, PRIMARY KEY (kaisya, tenpo, cd, gyo));
CREATE TABLE baihn_hist (LIKE baihn);
CREATE TABLE baisa (kaisya int, tenpo int, strdate int, cd int, jan bigint, befor_ukin numeric NOT NULL, ukin numeric NOT NULL, sagaku numeric NOT NULL);
