-- Seed of the RMS database stand-in (see schema.sql): a store's cashier, items, tenders, customers,
-- reason codes, one closed transaction and the configure button an administrator adds in Store
-- Operations Manager.
INSERT INTO cashier (number, name) VALUES ('1', 'Store Manager'), ('2', 'Pat Cashier');

INSERT INTO item (itemlookupcode, description, price, taxable) VALUES
    ('MUG', 'Coffee mug', 12.0000, true),
    ('TEA', 'Green tea, 100g', 6.5000, true),
    ('BEANS', 'Coffee beans, 1kg', 24.0000, true),
    ('BOOK', 'Brewing guide', 18.0000, false),
    ('POS.ShippingService', 'Shipping', 0.0000, false),
    ('POS.SalesTax', 'Shipping sales tax', 0.0000, false),
    -- The items the device profile of the loyalty seed names: shipping, its tax, gift card sale and top-up.
    ('SHIP', 'Shipping', 0.0000, false),
    ('SALESTAX', 'Shipping sales tax', 0.0000, false),
    ('GIFTCARD', 'Gift card', 25.0000, false),
    ('GIFTCARDINC', 'Gift card top-up', 25.0000, false);

INSERT INTO tender (description, code) VALUES
    ('Cash', 'CASH'),
    ('Loyalty Program', 'LOYALTY'),
    ('Gift Card', 'GIFT'),
    ('Credit Card', 'CC');

INSERT INTO customer (accountnumber, firstname, lastname, company, address, city, state, zip, country, phonenumber, emailaddress) VALUES
    ('1001', 'Ada', 'Lovelace', '', '12 St James Sq', 'London', '', 'SW1Y 4JH', 'UK', '555-0101', 'ada@example.com'),
    ('1002', 'Grace', 'Hopper', 'Navy', '1 Main St', 'Arlington', 'VA', '22201', 'US', '555-0102', 'grace@example.com'),
    ('2001', 'Walk', 'In', '', '', '', '', '', '', '', '');

INSERT INTO shipto (customerid, name, company, address, city, state, zip, country)
    SELECT id, 'Grace Hopper', 'Navy', '1 Main St', 'Arlington', 'VA', '22201', 'US' FROM customer WHERE accountnumber = '1002';

INSERT INTO reasoncode (code, description, type) VALUES
    ('SHIPTAX', 'Shipping tax change', 1),
    ('RETURNTAX', 'Return tax change', 1),
    ('RETURN', 'Customer return', 4),
    ('LOYALTY', 'Loyalty discount', 2);

INSERT INTO "transaction" (customerid, cashierid, total, comment)
    SELECT c.id, 1, 30.5000, 'Seed sale' FROM customer c WHERE c.accountnumber = '1001';
INSERT INTO transactionentry (transactionnumber, itemid, price, fullprice, quantity)
    SELECT 1, id, price, price, 1 FROM item WHERE itemlookupcode IN ('MUG', 'TEA');
INSERT INTO transactionentry (transactionnumber, itemid, price, fullprice, quantity)
    SELECT 1, id, 12.0000, 12.0000, 1 FROM item WHERE itemlookupcode = 'MUG';
INSERT INTO tenderentry (transactionnumber, tenderid, description, amount) VALUES (1, 1, 'Cash', 30.5000);

INSERT INTO custombutton (sequencenumber, type, command, caption, picture) VALUES
    (0, 1, 'LorlaVel.RMSComHooks.ConfigureHook', 'lorlaVel Configure', '');
