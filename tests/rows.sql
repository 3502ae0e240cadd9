TRUNCATE promocion;
INSERT INTO promocion VALUES
    (11, 'Calendario', 2, 'Cal dos', 'http://a/?x=1&y=<2>', true),
    (12, 'News', 1, 'News uno', 'n.html', true),
    (13, 'Calendario', 1, 'Cal uno', NULL, false),
    (14, 'a&b''c', 1, 'Raro <i>&', NULL, true);
