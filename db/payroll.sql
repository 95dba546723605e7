-- Payroll schema for the four loaders (003, 004, 006, 007), in PostgreSQL's dialect.
CREATE TABLE dept (
  deptno numeric PRIMARY KEY,
  dname varchar,
  loc varchar
);

CREATE TABLE emp (
  empno numeric PRIMARY KEY,
  ename varchar,
  job varchar,
  mgr numeric REFERENCES emp,
  hiredate timestamp(0),
  sal numeric,
  comm numeric,
  deptno numeric REFERENCES dept
);

-- The manager that the new department's first employee reports to.
INSERT INTO dept VALUES (10, 'ACCOUNTING', 'NEW YORK');
INSERT INTO emp VALUES (7839, 'KING', 'PRESIDENT', NULL, '1981-11-17', 5000, NULL, 10);

-- Each routine inserts its row and returns the number of rows it added.
CREATE SCHEMA payrollmaint;

CREATE FUNCTION payrollmaint.adddept(deptno numeric, dname varchar, loc varchar) RETURNS bigint
LANGUAGE sql AS $$
  WITH added AS (INSERT INTO dept VALUES ($1, $2, $3) RETURNING 1) SELECT count(*) FROM added
$$;

CREATE FUNCTION payrollmaint.addemp(empno numeric, ename varchar, job varchar, mgr numeric,
  hiredate timestamp, sal numeric, comm numeric, deptno numeric) RETURNS bigint
LANGUAGE sql AS $$
  WITH added AS (INSERT INTO emp VALUES ($1, $2, $3, $4, $5, $6, $7, $8) RETURNING 1) SELECT count(*) FROM added
$$;
