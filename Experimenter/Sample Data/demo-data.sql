-- Demo data for "Demo File.epr", run after ../blankDB/schema.sql. Three months of daily Sales and Footfall:
-- a weekday pattern, a lift on each day an experiment runs, and a little fixed noise.
INSERT INTO Timeframe (TimeframeID, TimeframeName) VALUES (1, 'Daily');

INSERT INTO Event (EventID, EventName) VALUES
    (1, 'Window Display'),
    (2, 'Radio Advert'),
    (3, 'Loyalty Card');

-- Window Display runs for two weeks twice, Radio Advert on single days, Loyalty Card from 19 February on.
INSERT INTO Event_Instances (InstanceStartDate, InstanceEndDate, isOneDay, isPerpetual, EventID) VALUES
    ('2024-01-15 00:00:00', '2024-01-28 00:00:00', 0, 0, 1),
    ('2024-03-04 00:00:00', '2024-03-17 00:00:00', 0, 0, 1),
    ('2024-02-01 00:00:00', '2024-02-01 00:00:00', 1, 0, 2),
    ('2024-02-14 00:00:00', '2024-02-14 00:00:00', 1, 0, 2),
    ('2024-03-22 00:00:00', '2024-03-22 00:00:00', 1, 0, 2),
    ('2024-02-19 00:00:00', '2024-02-19 00:00:00', 0, 1, 3);

INSERT INTO Outcome (OutcomeID, OutcomeName, Units, TimeframeID) VALUES
    (1, 'Sales', 'GBP', 1),
    (2, 'Footfall', 'Visitors', 1);

INSERT INTO Outcome_Data (OutcomeDate, OutcomeValue, OutcomeID)
WITH RECURSIVE
    days (n, day) AS (
        SELECT 0, '2024-01-01'
        UNION ALL
        SELECT n + 1, date(day, '+1 day') FROM days WHERE n < 90),
    -- Figure on a Sunday, Monday, ... Saturday (strftime %w 0 to 6).
    weekday (OutcomeID, w, base) AS (VALUES
        (1, 0, 900), (1, 1, 600), (1, 2, 620), (1, 3, 650), (1, 4, 700), (1, 5, 850), (1, 6, 1100),
        (2, 0, 450), (2, 1, 300), (2, 2, 310), (2, 3, 320), (2, 4, 350), (2, 5, 420), (2, 6, 560)),
    lift (EventID, OutcomeID, amount) AS (VALUES
        (1, 1, 120), (2, 1, 200), (3, 1, 80),
        (1, 2, 60), (2, 2, 150), (3, 2, 20))
SELECT days.day || ' 00:00:00',
       CAST(weekday.base
            + (SELECT coalesce(sum(lift.amount), 0)
               FROM Event_Instances i JOIN lift ON lift.EventID = i.EventID
               WHERE lift.OutcomeID = weekday.OutcomeID
                 AND days.day >= date(i.InstanceStartDate)
                 AND (i.isPerpetual = 1 OR days.day <= date(i.InstanceEndDate)))
            + (days.n * (17 + 20 * weekday.OutcomeID)) % 21 - 10 AS TEXT),
       weekday.OutcomeID
FROM days JOIN weekday ON weekday.w = CAST(strftime('%w', days.day) AS INTEGER)
ORDER BY weekday.OutcomeID, days.day;

INSERT INTO Prediction (PredictionID, PredictionName, OutcomeID) VALUES (1, 'Spring Sales', 1);

INSERT INTO Prediction_Events (EventID, PredictionID) VALUES (1, 1), (3, 1);
