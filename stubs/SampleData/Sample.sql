-- Sample panel account for the example host (start-panelview.sh): a panel of type 1 whose data
-- the host's store keeps as <PIFDataDir>\<GUID>.dat (a copy of Example.dat), with its account number
-- and the data number that the sample panel (<RPSPath>\Panels\5550100) answers.
INSERT INTO Panel (GUID, PanelID, PanelType, Name, Description, City, Template, Active, ModemID, Category, DataPhone)
  VALUES ('{5A3E0C1D-8F21-4B6A-9C3E-7D2F1A6B0001}', 1, 1, 'Example Panel', 'Sample account', 'Springfield', 0, 1, 0, 'U', '555-0100');
INSERT INTO tPnlActs (PanelGUID, AreaNumber, AccountID) VALUES ('{5A3E0C1D-8F21-4B6A-9C3E-7D2F1A6B0001}', 1, '1234');
