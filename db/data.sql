INSERT INTO staff VALUES (1, 'Somchai', 1), (2, 'Somsak', 2);
INSERT INTO productlevel VALUES (1, 'Main Store'), (2, 'Branch Store');
-- role 1 may view inventory 1; role 2 inventory 2, and has no item
INSERT INTO staffroleinventory VALUES (1, 1), (2, 2);
INSERT INTO property VALUES (1, 1);
INSERT INTO permissiongroup VALUES (1, 1, 'Purchasing'), (1, 2, 'จัดซื้อ'), (2, 1, 'Transfer'), (2, 2, 'โอนสินค้า'),
    (24, 1, 'Reports'), (24, 2, 'รายงาน');
INSERT INTO permissionitem VALUES
    (15001, 1, 1, 'Stock Count', 'item.aspx?id=15001'), (15001, 2, 1, 'ตรวจนับสินค้า', 'item.aspx?id=15001'),
    (15047, 1, 1, 'Purchase Order', 'item.aspx?id=15047'), (15047, 2, 1, 'ใบสั่งซื้อ', 'item.aspx?id=15047'),
    (15048, 1, 1, 'Requisition', 'item.aspx?id=15048'), (15048, 2, 1, 'ใบเบิก', 'item.aspx?id=15048'),
    (15056, 1, 1, 'Receive', 'item.aspx?id=15056'), (15056, 2, 1, 'รับสินค้า', 'item.aspx?id=15056'),
    (15057, 1, 1, 'Template', 'item.aspx?id=15057'), (15057, 2, 1, 'แม่แบบ', 'item.aspx?id=15057'),
    (18000, 1, 1, 'Template List', 'item.aspx?id=18000'), (18000, 2, 1, 'รายการแม่แบบ', 'item.aspx?id=18000'),
    (15068, 1, 2, 'Return', 'item.aspx?id=15068'), (15068, 2, 2, 'ส่งคืน', 'item.aspx?id=15068'),
    (15079, 1, 2, 'Send to Store', 'item.aspx?id=15079'), (15079, 2, 2, 'ส่งเข้าคลัง', 'item.aspx?id=15079'),
    (15096, 1, 2, 'Prefinish', 'item.aspx?id=15096'), (15096, 2, 2, 'เตรียมปิด', 'item.aspx?id=15096'),
    (15110, 1, 2, 'Template Order', 'item.aspx?id=15110'), (15110, 2, 2, 'สั่งตามแม่แบบ', 'item.aspx?id=15110'),
    (15111, 1, 2, 'Template Receive', 'item.aspx?id=15111'), (15111, 2, 2, 'รับตามแม่แบบ', 'item.aspx?id=15111'),
    (15119, 1, 2, 'Send to Agent', 'item.aspx?id=15119'), (15119, 2, 2, 'ส่งเข้าตัวแทนขาย', 'item.aspx?id=15119'),
    (15120, 1, 2, 'Agent Goods Out', 'item.aspx?id=15120'), (15120, 2, 2, 'สินค้าออก', 'item.aspx?id=15120'),
    (15200, 1, 2, 'Prefinish Report', 'item.aspx?id=15200'), (15200, 2, 2, 'รายงานเตรียมปิด', 'item.aspx?id=15200'),
    (15097, 1, 24, 'Stock Report', 'item.aspx?id=15097'), (15097, 2, 24, 'รายงานสินค้า', 'item.aspx?id=15097'),
    (15130, 1, 24, 'Old Order', 'item.aspx?id=15130'), (15130, 2, 24, 'สั่งซื้อในระบบเดิม', 'item.aspx?id=15130');
INSERT INTO staffrolepermission SELECT DISTINCT 1, PermissionItemID FROM permissionitem;
INSERT INTO documenttype VALUES
    (101, 1, 'Store Request'), (101, 2, 'ใบขอเบิกคลัง'), (102, 1, 'Store Form'), (102, 2, 'ใบเตรียมคลัง'),
    (103, 1, 'Store Transfer'), (103, 2, 'ใบโอนคลัง'), (104, 1, 'Store Return'), (104, 2, 'ใบคืนคลัง'),
    (201, 1, 'Kitchen Request'), (201, 2, 'ใบขอเบิกครัว'), (202, 1, 'Kitchen Form'), (202, 2, 'ใบเตรียมครัว'),
    (203, 1, 'Kitchen Transfer'), (203, 2, 'ใบโอนครัว'), (204, 1, 'Kitchen Return'), (204, 2, 'ใบคืนครัว');
INSERT INTO transfergroup VALUES (1, 101, 102, 103, 104), (2, 201, 202, 203, 204);
