-- Sample panel account for the example host (start-panelview.sh): a panel of type 1 whose data
-- the host's store keeps as <PIFDataDir>\<GUID>.dat (a copy of Example.dat), with its account number.
INSERT INTO Panel (GUID, PanelID, PanelType, Name, Description, City, Template, Active, ModemID, Category)
  VALUES ('{5A3E0C1D-8F21-4B6A-9C3E-7D2F1A6B0001}', 1, 1, 'Example Panel', 'Sample account', 'Springfield', 0, 1, 0, 'U');
INSERT INTO tPnlActs (PanelGUID, AreaNumber, AccountID) VALUES ('{5A3E0C1D-8F21-4B6A-9C3E-7D2F1A6B0001}', 1, '1234');
