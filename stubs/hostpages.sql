-- Stand-in for the host: lists the host page HostItem.aspx in the add-on's BribeNoSupportedPages.
INSERT INTO BribeNoSupportedPages (ID, ASPXPage, Caption, CaptionID, IsMaintScreen, DefaultColumn, DefaultRow, TableName, KeyColumn, KeyInputField, BusinessComponent, syscreated, sysmodified)
VALUES ('6f1c1d5e-0b4a-4c43-9a55-2f7d3c1e9a01', 'HostItem.aspx', 'Item', 0, 1, 'ccMain', 'crMain', 'HostItems', 'ID', 'ItemID', 'HostItems', '2026-01-01 00:00:00', '2026-01-01 00:00:00');
