-- group D
CREATE TABLE IF NOT EXISTS newcustomer.tbl_config_item (owner VARCHAR(50), kind VARCHAR(20), name VARCHAR(50), value VARCHAR(200),
  PRIMARY KEY (owner, kind, name));
CREATE TABLE IF NOT EXISTS html5.tbl_config_item LIKE newcustomer.tbl_config_item;
CREATE TABLE IF NOT EXISTS newcustomer.tbl_quick_link (tab VARCHAR(20), quick_id VARCHAR(20), name VARCHAR(100), link VARCHAR(200),
  PRIMARY KEY (tab, quick_id));
CREATE TABLE IF NOT EXISTS newcustomer.tbl_product_service (product_id VARCHAR(20) PRIMARY KEY, name VARCHAR(100), link VARCHAR(200));
CREATE TABLE IF NOT EXISTS newcustomer.tbl_broker (broker_id VARCHAR(10) PRIMARY KEY, name VARCHAR(100), thai_app CHAR(1) NOT NULL DEFAULT 'N',
  admin_service VARCHAR(200) NOT NULL DEFAULT '');
CREATE TABLE IF NOT EXISTS newcustomer.tbl_broker_message (broker_id VARCHAR(10), msg_time DATETIME, message VARCHAR(1000));
