-- group B
CREATE TABLE IF NOT EXISTS prs.tbl_query_meaning (cmd VARCHAR(50) PRIMARY KEY, meaning VARCHAR(500));
