-- The Tickets table that ReportWindow reads, in SQL that SQL Server Compact and SQLite both take.
CREATE TABLE Tickets (
    TicketType NVARCHAR(50) NOT NULL,
    Used BIT NOT NULL
);
