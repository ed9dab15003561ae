-- 010: the workflows of the workflow editor and runner (GipeController, Gipe.GipeExecutor) and the webhooks
-- (WHController, WebHooks). All on the connection ApplicationServices. Their objects (ConfigObjects) are in
-- 014_api_objects.sql, because ConfigObjects is created by 012's files, which load after this one.
-- The program loads the result sets into a DataTable that takes the key columns of the rows as the table's primary
-- key: a column that may be NULL is given as an expression. Long texts are mediumtext, not longtext (MySql.Data
-- gives longtext a MaxLength of 0).

-- The node kinds that the editor offers (GetTemplates). NodeKey is the Type of a node in the workflow XML: start
-- (where a run begins), object (the user picks a row of the object Name), process (the process Name runs),
-- workflow (the active version of the workflow Name runs), question (the user answers Text), end. NodeAreas lists
-- the AreaIds of the workflows that may use the kind, separated by commas (blank: all).
CREATE TABLE IF NOT EXISTS GipeNodeTemplates (
  NodeOriginId int NOT NULL PRIMARY KEY,
  NodeType int NOT NULL,
  NodeKey varchar(50) NOT NULL,
  NodeIcon varchar(256) NOT NULL DEFAULT '',
  NodeDescrip varchar(256) NOT NULL DEFAULT '',
  NodeAreas varchar(1000) NULL
);

-- A workflow by versions. WorkflowId is the name of the process of the workflow kind (ConfigProcesses, cpr_tp_id
-- 11) that it belongs to; at most one version is Active, the one that runs. WorkflowData is the XML of the editor:
--   <Workflow Id="..."><Nodes>
--     <Node Id="1" Type="start" Next="2"><Step StepId="..." /></Node>
--     <Node Id="2" Type="process" Name="..." Next="3"><Step /><Param Name="..." Value="..." /></Node>
--     <Node Id="3" Type="question" Text="..." Next="4" NextNo="5"><Step /></Node> ...
--   </Nodes></Workflow>
-- Id: a whole number, unique in the workflow (the graph id); Next: the Id of the following node (none: the run
-- ends); NextNo: the node that follows a question answered no or false; Param: a fixed value of a parameter of
-- the process. The editor writes an empty Step in each node; loading a version writes there the StepId of the node
-- (none while the version is not generated).
CREATE TABLE IF NOT EXISTS GipeWorkflows (
  WorkflowId varchar(128) NOT NULL,
  Version int NOT NULL,
  AreaId varchar(128) NULL,
  ModuleId varchar(128) NULL,
  Descrip varchar(256) NOT NULL DEFAULT '',
  WorkflowData mediumtext NULL,
  Active tinyint(1) NOT NULL DEFAULT 0,
  PRIMARY KEY (WorkflowId, Version)
);

-- The steps of a generated version, one per node of its XML (Gipe_GenerateWorkflow); what the runner follows.
CREATE TABLE IF NOT EXISTS GipeWorkflowSteps (
  StepId int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  WorkflowId varchar(128) NOT NULL,
  Version int NOT NULL,
  GraphId int NOT NULL,
  NodeType varchar(50) NOT NULL,
  Name varchar(128) NULL,
  NextGraphId int NULL,
  NextNoGraphId int NULL,
  Text varchar(1000) NULL,
  UNIQUE KEY GipeWorkflowSteps_Graph (WorkflowId, Version, GraphId)
);

-- A run of a workflow (its active version). A workflow node starts a run of its own (ParentExecutionId,
-- ParentStepId); RootExecutionId is the first run of the tree (its own id for that one). Status: running, waiting
-- (a step waits for the user), paused (a debugging run waits before NextStepId), finished, failed, aborted.
-- ObjectName and ObjectWhere: the row the run works on, once an object step has chosen it.
CREATE TABLE IF NOT EXISTS GipeExecutions (
  ExecutionId int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  RootExecutionId int NULL,
  ParentExecutionId int NULL,
  ParentStepId int NULL,
  WorkflowId varchar(128) NOT NULL,
  Version int NOT NULL,
  UserId varchar(128) NULL,
  ObjectName varchar(128) NULL,
  ObjectWhere mediumtext NULL,
  Debug tinyint(1) NOT NULL DEFAULT 0,
  Status varchar(20) NOT NULL DEFAULT 'running',
  NextStepId int NULL,
  LastStepId int NULL,
  StartDate datetime NOT NULL,
  EndDate datetime NULL,
  Message mediumtext NULL
);

-- The trace of a run: one row each time a step is reached, with what it got and how it ended. Status: running,
-- waiting (for the user's parameters, row or answer), done, failed, aborted. Params: the values the process got, as
-- a JSON array of {"Key", "Value"}.
CREATE TABLE IF NOT EXISTS GipeExecutionSteps (
  TraceId int NOT NULL AUTO_INCREMENT PRIMARY KEY,
  ExecutionId int NOT NULL,
  StepId int NOT NULL,
  GraphId int NOT NULL,
  Status varchar(20) NOT NULL,
  Params mediumtext NULL,
  ObjectName varchar(128) NULL,
  ObjectWhere mediumtext NULL,
  Response varchar(1000) NULL,
  Message mediumtext NULL,
  StartDate datetime NOT NULL,
  EndDate datetime NULL,
  KEY GipeExecutionSteps_Execution (ExecutionId, StepId)
);

-- A webhook: a call to webhook/{WebHookId} (bearer token; the user's rights) or, when AllowGuest, to
-- webhook/guest/{WebHookId} (no token; run as GuestUserName) runs the process ProcessName, on the row of
-- ObjectName that meets ObjectWhere when an object is named, with the values of the request as its parameters.
CREATE TABLE IF NOT EXISTS WebHooks (
  WebHookId varchar(128) NOT NULL PRIMARY KEY,
  Description varchar(256) NOT NULL DEFAULT '',
  ProcessName varchar(128) NOT NULL,
  ObjectName varchar(128) NULL,
  ObjectWhere text NULL,
  AllowGuest tinyint(1) NOT NULL DEFAULT 0,
  GuestUserName varchar(256) NULL,
  Active tinyint(1) NOT NULL DEFAULT 1
);

INSERT INTO GipeNodeTemplates (NodeOriginId, NodeType, NodeKey, NodeIcon, NodeDescrip, NodeAreas)
  VALUES (1, 0, 'start', 'fa fa-play', 'Start', NULL),
         (2, 1, 'object', 'fa fa-table', 'Choose a row of an object', NULL),
         (3, 2, 'process', 'fa fa-cog', 'Run a process', NULL),
         (4, 3, 'workflow', 'fa fa-sitemap', 'Run a workflow', NULL),
         (5, 4, 'question', 'fa fa-question', 'Ask the user', NULL),
         (6, 5, 'end', 'fa fa-stop', 'End', NULL)
  ON DUPLICATE KEY UPDATE NodeOriginId = NodeOriginId;

DELIMITER //

-- Saves a version of a workflow. A blank WorkflowId gets a new one; a Version that the workflow lacks (0 for a new
-- one) becomes the next number; both are handed back. Saving a version drops its steps: it must be generated again.
-- An Active version makes the others inactive.
DROP PROCEDURE IF EXISTS Gipe_SaveWorkflow //
CREATE PROCEDURE Gipe_SaveWorkflow(OUT RETURN_VALUE int, INOUT WorkflowId varchar(128), INOUT Version int,
                                   IN AreaId varchar(128), IN ModuleId varchar(128), IN Descrip varchar(256),
                                   IN WorkflowData mediumtext, IN Active tinyint(1))
BEGIN
  IF WorkflowId IS NULL OR WorkflowId = '' THEN
    SET WorkflowId = UUID();
  END IF;
  IF Version IS NOT NULL AND EXISTS (SELECT 1 FROM GipeWorkflows w WHERE w.WorkflowId = WorkflowId AND w.Version = Version) THEN
    UPDATE GipeWorkflows w SET w.AreaId = AreaId, w.ModuleId = ModuleId, w.Descrip = COALESCE(Descrip, ''),
                               w.WorkflowData = WorkflowData, w.Active = COALESCE(Active, 0)
    WHERE w.WorkflowId = WorkflowId AND w.Version = Version;
    DELETE FROM GipeWorkflowSteps WHERE GipeWorkflowSteps.WorkflowId = WorkflowId AND GipeWorkflowSteps.Version = Version;
  ELSE
    SET Version = (SELECT COALESCE(MAX(w.Version), 0) + 1 FROM GipeWorkflows w WHERE w.WorkflowId = WorkflowId);
    INSERT INTO GipeWorkflows (WorkflowId, Version, AreaId, ModuleId, Descrip, WorkflowData, Active)
      VALUES (WorkflowId, Version, AreaId, ModuleId, COALESCE(Descrip, ''), WorkflowData, COALESCE(Active, 0));
  END IF;
  IF Active = 1 THEN
    UPDATE GipeWorkflows w SET w.Active = 0 WHERE w.WorkflowId = WorkflowId AND w.Version <> Version AND w.Active = 1;
  END IF;
  SET RETURN_VALUE = 1;
END //

-- Turns the XML of a version into its steps (kept by Id, so a step keeps its StepId when generated again), after
-- checking it: one start node, whole and unique Ids, known types, a Name where the type needs one, and Next and
-- NextNo naming nodes of the workflow. A failed check changes nothing.
DROP PROCEDURE IF EXISTS Gipe_GenerateWorkflow //
CREATE PROCEDURE Gipe_GenerateWorkflow(OUT RETURN_VALUE int, IN WorkflowId varchar(128), IN Version int)
BEGIN
  DECLARE vData mediumtext;
  DECLARE vCount int;
  DECLARE vPass int DEFAULT 1;
  DECLARE i int;
  DECLARE vNode varchar(100);
  DECLARE vId varchar(1000);
  DECLARE vType varchar(1000);
  DECLARE vName varchar(1000);
  DECLARE vNext varchar(1000);
  DECLARE vNextNo varchar(1000);
  DECLARE vText varchar(1000);
  DECLARE vIds mediumtext DEFAULT '';
  DECLARE vError varchar(200) DEFAULT NULL;
  SET vData = (SELECT w.WorkflowData FROM GipeWorkflows w WHERE w.WorkflowId = WorkflowId AND w.Version = Version);
  IF vData IS NULL THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'The workflow version does not exist or has no XML.';
  END IF;
  SET vCount = ExtractValue(vData, 'count(/Workflow/Nodes/Node)');
  IF ExtractValue(vData, 'count(/Workflow/Nodes/Node[@Type="start"])') <> 1 THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'The workflow must have one start node.';
  END IF;
  -- Pass 1 checks every node, pass 2 writes the steps.
  WHILE vPass <= 2 DO
    SET i = 1;
    WHILE i <= vCount DO
      SET vNode = CONCAT('/Workflow/Nodes/Node[', i, ']');
      SET vId = ExtractValue(vData, CONCAT(vNode, '/@Id'));
      SET vType = LOWER(ExtractValue(vData, CONCAT(vNode, '/@Type')));
      SET vName = ExtractValue(vData, CONCAT(vNode, '/@Name'));
      SET vNext = ExtractValue(vData, CONCAT(vNode, '/@Next'));
      SET vNextNo = ExtractValue(vData, CONCAT(vNode, '/@NextNo'));
      SET vText = ExtractValue(vData, CONCAT(vNode, '/@Text'));
      IF vPass = 1 THEN
        IF NOT vId REGEXP '^[0-9]{1,9}$' THEN
          SET vError = CONCAT('Node ', i, ': the Id must be a whole number.');
        ELSEIF ExtractValue(vData, CONCAT('count(/Workflow/Nodes/Node[@Id="', vId, '"])')) <> 1 THEN
          SET vError = CONCAT('Node ', vId, ': the Id is not unique.');
        ELSEIF vType NOT IN ('start', 'object', 'process', 'workflow', 'question', 'end') THEN
          SET vError = CONCAT('Node ', vId, ': the type is unknown.');
        ELSEIF vType IN ('object', 'process', 'workflow') AND vName = '' THEN
          SET vError = CONCAT('Node ', vId, ': the Name is missing.');
        ELSEIF vNext <> '' AND (NOT vNext REGEXP '^[0-9]{1,9}$'
               OR ExtractValue(vData, CONCAT('count(/Workflow/Nodes/Node[@Id="', vNext, '"])')) = 0) THEN
          SET vError = CONCAT('Node ', vId, ': Next names no node.');
        ELSEIF vNextNo <> '' AND (NOT vNextNo REGEXP '^[0-9]{1,9}$'
               OR ExtractValue(vData, CONCAT('count(/Workflow/Nodes/Node[@Id="', vNextNo, '"])')) = 0) THEN
          SET vError = CONCAT('Node ', vId, ': NextNo names no node.');
        END IF;
        IF vError IS NOT NULL THEN
          SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = vError;
        END IF;
      ELSE
        INSERT INTO GipeWorkflowSteps (WorkflowId, Version, GraphId, NodeType, Name, NextGraphId, NextNoGraphId, Text)
          VALUES (WorkflowId, Version, CAST(vId AS UNSIGNED), vType, NULLIF(vName, ''),
                  IF(vNext = '', NULL, CAST(vNext AS UNSIGNED)), IF(vNextNo = '', NULL, CAST(vNextNo AS UNSIGNED)),
                  NULLIF(vText, ''))
          ON DUPLICATE KEY UPDATE NodeType = VALUES(NodeType), Name = VALUES(Name), NextGraphId = VALUES(NextGraphId),
                                  NextNoGraphId = VALUES(NextNoGraphId), Text = VALUES(Text);
        SET vIds = CONCAT(vIds, ',', vId);
      END IF;
      SET i = i + 1;
    END WHILE;
    SET vPass = vPass + 1;
  END WHILE;
  DELETE FROM GipeWorkflowSteps
  WHERE GipeWorkflowSteps.WorkflowId = WorkflowId AND GipeWorkflowSteps.Version = Version
    AND FIND_IN_SET(CAST(GipeWorkflowSteps.GraphId AS CHAR), vIds) = 0;
  SET RETURN_VALUE = 1;
END //

-- The nodes of the stored XML of a version with the StepId of each (NULL while the version is not generated).
DROP PROCEDURE IF EXISTS Gipe_GetNodeSteps //
CREATE PROCEDURE Gipe_GetNodeSteps(OUT RETURN_VALUE int, IN WorkflowId varchar(128), IN Version int)
BEGIN
  DECLARE vIds mediumtext;
  DECLARE vCount int;
  -- The Ids of the nodes, separated by single spaces.
  SET vIds = TRIM(IFNULL(ExtractValue((SELECT w.WorkflowData FROM GipeWorkflows w
                                       WHERE w.WorkflowId = WorkflowId AND w.Version = Version),
                                      '/Workflow/Nodes/Node/@Id'), ''));
  SET vCount = IF(vIds = '', 0, LENGTH(vIds) - LENGTH(REPLACE(vIds, ' ', '')) + 1);
  WITH RECURSIVE n (i) AS (SELECT 1 FROM DUAL WHERE vCount > 0 UNION ALL SELECT n.i + 1 FROM n WHERE n.i < vCount)
  SELECT CAST(x.Id AS SIGNED) AS GraphId, IFNULL(s.StepId, NULL) AS StepId
  FROM (SELECT SUBSTRING_INDEX(SUBSTRING_INDEX(vIds, ' ', n.i), ' ', -1) AS Id FROM n) x
  LEFT JOIN GipeWorkflowSteps s ON s.WorkflowId = WorkflowId AND s.Version = Version AND CAST(s.GraphId AS CHAR) = x.Id
  WHERE x.Id REGEXP '^[0-9]{1,9}$';
  SET RETURN_VALUE = 1;
END //

-- Starts a run of the active version of WorkflowId: the run (running; paused when Debug) and the trace of its start
-- step (done). NextStepId: the step after the start one (none: the run is finished at once). ParentExecutionId
-- and ParentStepId: the run and the workflow step that start this one (NULL for a first run).
DROP PROCEDURE IF EXISTS Gipe_StartExecution //
CREATE PROCEDURE Gipe_StartExecution(OUT RETURN_VALUE int, IN WorkflowId varchar(128), IN UserId varchar(128),
                                     IN ObjectName varchar(128), IN ObjectWhere mediumtext, IN Debug tinyint(1),
                                     IN ParentExecutionId int, IN ParentStepId int, OUT ExecutionId int,
                                     OUT NextStepId int)
BEGIN
  DECLARE vVersion int;
  DECLARE vStart int;
  DECLARE vRoot int;
  SET vVersion = (SELECT w.Version FROM GipeWorkflows w WHERE w.WorkflowId = WorkflowId AND w.Active = 1
                  ORDER BY w.Version DESC LIMIT 1);
  IF vVersion IS NULL THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'The workflow has no active version.';
  END IF;
  SET vStart = (SELECT s.StepId FROM GipeWorkflowSteps s
                WHERE s.WorkflowId = WorkflowId AND s.Version = vVersion AND s.NodeType = 'start' LIMIT 1);
  IF vStart IS NULL THEN
    SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'The active version of the workflow is not generated.';
  END IF;
  SET NextStepId = (SELECT n.StepId FROM GipeWorkflowSteps s
                    JOIN GipeWorkflowSteps n ON n.WorkflowId = s.WorkflowId AND n.Version = s.Version AND n.GraphId = s.NextGraphId
                    WHERE s.StepId = vStart);
  SET vRoot = (SELECT p.RootExecutionId FROM GipeExecutions p WHERE p.ExecutionId = ParentExecutionId);
  INSERT INTO GipeExecutions (RootExecutionId, ParentExecutionId, ParentStepId, WorkflowId, Version, UserId, ObjectName,
                              ObjectWhere, Debug, Status, NextStepId, LastStepId, StartDate, EndDate)
    VALUES (vRoot, ParentExecutionId,
            ParentStepId, WorkflowId, vVersion, UserId, ObjectName, ObjectWhere, COALESCE(Debug, 0),
            IF(NextStepId IS NULL, 'finished', IF(Debug = 1, 'paused', 'running')), NextStepId, vStart, NOW(),
            IF(NextStepId IS NULL, NOW(), NULL));
  SET ExecutionId = LAST_INSERT_ID();
  UPDATE GipeExecutions e SET e.RootExecutionId = e.ExecutionId WHERE e.ExecutionId = ExecutionId AND e.RootExecutionId IS NULL;
  INSERT INTO GipeExecutionSteps (ExecutionId, StepId, GraphId, Status, ObjectName, ObjectWhere, StartDate, EndDate)
    SELECT ExecutionId, s.StepId, s.GraphId, 'done', ObjectName, ObjectWhere, NOW(), NOW()
    FROM GipeWorkflowSteps s WHERE s.StepId = vStart;
  SET RETURN_VALUE = 1;
END //

-- Records what a step of a run reached (Status running, waiting, done, failed or aborted) and where the run stands:
-- the step's open trace (running or waiting) is updated, else a trace is added; the values given (not NULL) are
-- kept on it. The run takes ExecutionStatus and NextStepId (NULL: none); a done step becomes its LastStepId; a
-- chosen row (ObjectName) becomes the run's row; a finished, failed or aborted run gets its EndDate and Message.
DROP PROCEDURE IF EXISTS Gipe_SetStep //
CREATE PROCEDURE Gipe_SetStep(OUT RETURN_VALUE int, IN ExecutionId int, IN StepId int, IN Status varchar(20),
                              IN Params mediumtext, IN ObjectName varchar(128), IN ObjectWhere mediumtext,
                              IN Response varchar(1000), IN Message mediumtext, IN ExecutionStatus varchar(20),
                              IN NextStepId int)
BEGIN
  DECLARE vTrace int;
  DECLARE vEnded tinyint(1) DEFAULT Status IN ('done', 'failed', 'aborted');
  SET vTrace = (SELECT t.TraceId FROM GipeExecutionSteps t
                WHERE t.ExecutionId = ExecutionId AND t.StepId = StepId AND t.Status IN ('running', 'waiting')
                ORDER BY t.TraceId DESC LIMIT 1);
  IF vTrace IS NULL THEN
    INSERT INTO GipeExecutionSteps (ExecutionId, StepId, GraphId, Status, Params, ObjectName, ObjectWhere, Response,
                                    Message, StartDate, EndDate)
      SELECT ExecutionId, s.StepId, s.GraphId, Status, Params, ObjectName, ObjectWhere, Response, Message, NOW(),
             IF(vEnded, NOW(), NULL)
      FROM GipeWorkflowSteps s WHERE s.StepId = StepId;
  ELSE
    UPDATE GipeExecutionSteps t SET t.Status = Status, t.Params = COALESCE(Params, t.Params),
           t.ObjectName = COALESCE(ObjectName, t.ObjectName), t.ObjectWhere = COALESCE(ObjectWhere, t.ObjectWhere),
           t.Response = COALESCE(Response, t.Response), t.Message = COALESCE(Message, t.Message),
           t.EndDate = IF(vEnded, NOW(), NULL)
    WHERE t.TraceId = vTrace;
  END IF;
  UPDATE GipeExecutions e SET e.Status = COALESCE(ExecutionStatus, e.Status), e.NextStepId = NextStepId,
         e.LastStepId = IF(Status = 'done', StepId, e.LastStepId),
         e.ObjectName = COALESCE(ObjectName, e.ObjectName), e.ObjectWhere = COALESCE(ObjectWhere, e.ObjectWhere),
         e.EndDate = IF(ExecutionStatus IN ('finished', 'failed', 'aborted'), NOW(), e.EndDate),
         e.Message = COALESCE(Message, e.Message)
  WHERE e.ExecutionId = ExecutionId;
  SET RETURN_VALUE = 1;
END //

-- The active webhook WebHookId (no row: none).
DROP PROCEDURE IF EXISTS WebHooks_Get //
CREATE PROCEDURE WebHooks_Get(OUT RETURN_VALUE int, IN WebHookId varchar(128))
BEGIN
  SELECT h.WebHookId, h.Description, h.ProcessName, h.ObjectName, h.ObjectWhere, h.AllowGuest, h.GuestUserName
  FROM WebHooks h
  WHERE h.WebHookId = WebHookId AND h.Active = 1;
  SET RETURN_VALUE = 1;
END //

DELIMITER ;
