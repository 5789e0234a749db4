-- Made-up products for the tests and for trying the program by hand.
DROP TABLE IF EXISTS towary;
CREATE TABLE towary (
    kod varchar(20) PRIMARY KEY,
    nazwa varchar(100) NOT NULL,
    cena_det numeric(10,2),
    cena_zak numeric(10,2),
    stan numeric(10,3),
    stawka_vat varchar(5),
    jednostka varchar(10),
    grupa varchar(40),
    producent varchar(60),
    data_zmiany timestamp
);
INSERT INTO towary VALUES
    ('5900541001069', 'Mleko 3,2% 1l', 3.49, 2.80, 120, '5', 'szt', 'Nabiał', 'Mleczarnia Wzór', '2025-02-27 08:00:00'),
    ('5901588017457', 'Chleb żytni 500g', 6.99, 5.10, 35.5, '5', 'szt', 'Pieczywo', NULL, '2025-02-27 08:00:00'),
    ('5900012000232', 'Cukier 1kg', 4.99, 3.90, 80, '5', 'kg', 'Spożywcze', 'Cukrownia Przykład', NULL);
INSERT INTO towary
    SELECT '20000' || lpad(n::text, 8, '0'), 'Towar próbny ' || n, 1.00 + n / 100.0, 0.50 + n / 100.0, n, '23', 'szt', 'Próbne', NULL, NULL
    FROM generate_series(1, 247) AS n;
