-- Stand-in for the AdventureWorksDW warehouse (SQLite): only the columns that vSale reads.
CREATE TABLE DimCustomer (CustomerKey INTEGER PRIMARY KEY);
CREATE TABLE DimProduct (ProductKey INTEGER PRIMARY KEY, EnglishProductName TEXT);
CREATE TABLE FactInternetSales (CustomerKey INTEGER REFERENCES DimCustomer,
                                ProductKey INTEGER REFERENCES DimProduct);
INSERT INTO DimCustomer VALUES (11000), (11001), (11002), (11003);
INSERT INTO DimProduct VALUES (310, 'Road-150 Red, 62'), (477, 'Water Bottle - 30 oz.'),
                              (478, 'Mountain Bottle Cage'), (528, 'Mountain Tire Tube');
INSERT INTO FactInternetSales VALUES (11000, 310), (11000, 477), (11000, 478),
                                     (11001, 477), (11001, 528), (11002, 310), (11003, 477);
