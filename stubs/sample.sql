-- Sample rows for the README's run and the tests: store 1, bill CB101 of 2026-12-16 for the
-- registered customer 7, and the walk-in bill CB102 made from order OR5 with an advance.
INSERT INTO Setup VALUES ('Lakeside Retail Ltd');
INSERT INTO Store VALUES (1, 'Lakeside Mart', '12 Harbour Road', 'Dock Side', NULL, 'Kochi', '682001', '0484-2345678',
    '32AB1234,OLD99', 'C-778', 'Thank you, visit again', 'Goods once sold are not taken back');
INSERT INTO Customer VALUES (7, 'Asha Menon', '4 Lake View', 'Panampilly Nagar', NULL, 'Kochi', '682036', '9847000001');
INSERT INTO NumberSeries VALUES ('CB');
INSERT INTO BillHeader VALUES (1, '2026-12-16', 'CB', 101, 7, '14:05:00', 3, 0.4, NULL, NULL, NULL);
INSERT INTO BillDetail VALUES (1, '2026-12-16', 'CB', 101, 1, 'Basmati Rice 5kg', 2, 450, 900, 0),
    (1, '2026-12-16', 'CB', 101, 2, 'Sunflower Oil 1L', 1, 180, 180, 20),
    (1, '2026-12-16', 'CB', 101, 3, 'Tea Powder 250g', 3, 95, 285, 0);
INSERT INTO OrderHeader VALUES (1, '2026-12-10', 'OR', 5, 'Ravi Kumar', '22 Temple Street', NULL, NULL, 'Kochi', '9847000002', 300);
INSERT INTO BillHeader VALUES (1, '2026-12-16', 'CB', 102, NULL, '16:30:00', 1, 0, '2026-12-10', 5, 'OR');
INSERT INTO BillDetail VALUES (1, '2026-12-16', 'CB', 102, 1, 'Birthday Cake 1kg', 1, 750, 750, 0);
INSERT INTO OptionGroup VALUES (2, 'Bill');
INSERT INTO OptionParameter VALUES (2, 61, 'ForwardFeed', '4'), (2, 62, 'ReverseFeed', '0'), (2, 74, 'LinesTopSkip', '0'),
    (2, 75, 'LinesBottomSkip', '0'), (2, 76, 'LinesPerPage', '60');
-- Store 1's own forward feed, over the general 4.
INSERT INTO Option4Store VALUES (2, 61, 1, '6');
