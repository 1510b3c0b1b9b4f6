-- The sample court: a small made-up county court for trying the program and for the tests.
-- Loaded after db/schema.sql (db/sampledb.sh). Sign-in user clerk / clerk123 (made by sampledb.sh).
-- Cases (year type sequence, litigants):
--   criminal (GALCRT.MASCRM): 2023 CF 123 DF 1 DOE JOHN (one litigant; judge JONES, hearing 2099
--     before SMITH); 2023 CM 45 DF 1 ROE RICHARD, DF 2 ROE MARY; 2024 TR 777 DF 1 PUBLIC JOHN Q
--     (judge BROWN, who has no user)
--   civil (GALCRT.MASCIV): 2023 L 88 PL 1 ACME SUPPLY CO, DF 1 WIDGET WORKS INC (judge JONES,
--     past hearing before SMITH); 2024 D 12 PE 1 GREEN ANN, RE 1 GREEN TOM, GL 1 (guardian, not a
--     party); 2023 JD 5 MI 1 MINOR A (state's attorney KELLY)
--   wills (GALCRT.TESTAT): 2023 W 9 TE 1 OLD HENRY
-- Filing codes with keywords (GALIMG.IMGFILECODES) and form IDs for the CIRCUIT CLERK and
-- PROSECUTOR offices (GALIMG.IMGFORMIDS); holidays in GALCRT.STPDAT; clerk's stored signature.

INSERT INTO galcrt.arysft (sftclknam, sftctynam) VALUES ('MARY SAMPLE, CIRCUIT CLERK', 'PRAIRIE');

INSERT INTO galcrt.arycty (ctynci, ctynam) VALUES ('058', 'Prairie'), ('016', 'Cook'), ('057', 'Peoria');

INSERT INTO galcrt.aryjdg (jdgnam, jdgusr) VALUES
    ('SMITH ROBERT', 'RSMITH'),
    ('JONES ALICE', 'AJONES'),
    ('BROWN PAUL', '');

INSERT INTO galcrt.mascrm (masyer, mastyp, masseq, masltp, maslit, masnam, masaty, masfdt, masasgjdg) VALUES
    (2023, 'CF', 123, 'DF', 1, 'DOE JOHN', 'PUBLIC DEFENDER', 20230301, 'JONES ALICE'),
    (2023, 'CM', 45, 'DF', 1, 'ROE RICHARD', '', 20230410, 'SMITH ROBERT'),
    (2023, 'CM', 45, 'DF', 2, 'ROE MARY', '', 20230410, 'SMITH ROBERT'),
    (2024, 'TR', 777, 'DF', 1, 'PUBLIC JOHN Q', '', 20240115, 'BROWN PAUL');

INSERT INTO galcrt.masciv (masyer, mastyp, masseq, masltp, maslit, masnam, massub, masaty, mascdt, masfdt, masasgjdg, massa) VALUES
    (2023, 'L', 88, 'PL', 1, 'ACME SUPPLY CO', 1, 'LAW OFFICE OF A LAWYER', 0, 20230505, 'JONES ALICE', ''),
    (2023, 'L', 88, 'DF', 1, 'WIDGET WORKS INC', 1, '', 0, 20230505, 'JONES ALICE', ''),
    (2024, 'D', 12, 'PE', 1, 'GREEN ANN', 2, '', 0, 20240201, 'SMITH ROBERT', ''),
    (2024, 'D', 12, 'RE', 1, 'GREEN TOM', 2, '', 0, 20240201, 'SMITH ROBERT', ''),
    (2024, 'D', 12, 'GL', 1, 'GUARDIAN AD LITEM', 2, '', 0, 20240201, 'SMITH ROBERT', ''),
    (2023, 'JD', 5, 'MI', 1, 'MINOR A', 0, '', 20231231, 20230601, 'JONES ALICE', 'KELLY');

INSERT INTO galcrt.testat (tesyer, testyp, tesseq, tesltp, teslit, testor, tesimgcas) VALUES
    (2023, 'W', 9, 'TE', 1, 'OLD HENRY', 'Y');

INSERT INTO galcrt.hrgdta (hrgyer, hrgtyp, hrgseq, hrgltp, hrglit, hrghdt, hrgjdg) VALUES
    (2023, 'CF', 123, 'DF', 1, 20990115, 'SMITH ROBERT'),
    (2023, 'L', 88, 'DF', 1, 20200101, 'SMITH ROBERT');

INSERT INTO galcrt.stpdat (stprtp, stpcdt) VALUES ('H', 20251225), ('H', 20260101), ('H', 20261225);

INSERT INTO galimg.imgfilecodes (imgfcid, fcdesc, evtcod, secure, rsentry, keywords, casetypes, activeflg, efilecode) VALUES
    (1, 'MOTION TO DISMISS', 501, 'N', 'MOTION TO DISMISS FILED', 'motion/dismiss', 'CF,CM,TR,L,D', 'Y', 1),
    (2, 'MOTION', 500, 'N', 'MOTION FILED', 'motion', 'CF,CM,TR,L,D', 'Y', 1),
    (3, 'MOTION FOR CONTINUANCE', 502, 'N', 'MOTION FOR CONTINUANCE FILED', 'motion/continuance', 'CF,CM,TR', 'Y', 1),
    (4, 'APPEARANCE', 300, 'N', 'APPEARANCE FILED', 'appearance', 'CF,CM,TR,L,D', 'Y', 1),
    (5, 'PETITION FOR DISSOLUTION', 200, 'I', 'PETITION FOR DISSOLUTION FILED', 'petition/dissolution', 'D', 'Y', 1),
    (6, 'PSYCHOLOGICAL EVALUATION', 700, 'Y', 'EVALUATION FILED', 'evaluation/psychological', 'CF,JD', 'Y', 1),
    (7, 'ORDER', 800, 'N', 'ORDER ENTERED', 'order', 'CF,CM,L,D', 'Y', 0),
    (8, 'SUBPOENA', 900, 'N', 'SUBPOENA ISSUED', 'subpoena', 'CF,CM,L', 'N', 1),
    (9, 'INVENTORY', 400, 'N', 'INVENTORY FILED', 'inventory', 'W', 'Y', 1);

INSERT INTO galimg.imgformids (formid, grpid, imgfcid, formname) VALUES
    ('CR-101', 'CIRCUIT CLERK', 4, 'Criminal Appearance'),
    ('CR-102.1', 'CIRCUIT CLERK', 1, 'Motion to Dismiss Charges'),
    ('DV-300', 'CIRCUIT CLERK', 5, 'Petition for Dissolution'),
    ('SA-201', 'PROSECUTOR', 3, 'State Motion for Continuance'),
    ('SA-202', 'PROSECUTOR', 6, 'Evaluation Request');

-- The clerk's stored signature: a 48x16 PNG scribble, encrypted by the program's own
-- SignatureStore.EncryptSignature (as the program stores signatures).
INSERT INTO galgen.gensig (sigusr, sigimg) VALUES ('clerk', '\xa6d4779c53c172e0fb5587626089a0c42c78ed54b3b201820eb5a6d157c1462457d6c8e1ab7a2fe2c8e19c1b2e56b224f938a108680172afd706e7cd613f3723eee95d150f235d35bfed3493edc7d4053504cb97fb7cd64065ba242b16609dab3632d754d13af4267d171527fbbb9b26f945279816bccd6f1099124b6cf975d2031e1134149425e71e6741ea3fa4ecfe68e292d3e5c2c7d84e517509730370966a2647fd746c9a1be2e6a2f6d8bc4b07fc3f9a1472ee0f9c8efdcb7316866d52fde508828a711f2ff2de62c61e3a493e23d0037556d403dc3fca8975568b8d19ed640a5e480db3d169c7af7c84fb60773a5ef82383c3636d87754c9494bcc9e1');
