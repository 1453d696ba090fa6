-- group K
CREATE TABLE IF NOT EXISTS prs.tbl_graph_command (command VARCHAR(20) PRIMARY KEY, description VARCHAR(200));
