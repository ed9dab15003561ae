-- 010: the objects of the workflow editor and of the webhooks (their tables are in 010_api.sql), here because
-- ConfigObjects is created by 012's files, which load after 010's. Each entity has its collection (ParentName), as
-- the Web API description needs. All on the connection ApplicationServices; none is in the Web API.
-- GipeWorkflows / GipeWorkflow: the versions of a workflow, which the editor loads as a collection and writes as an
-- entity (a new workflow's first version). WorkflowProcesses / WorkflowProcess: the processes, a new workflow
-- taking its id and description from the process of the workflow kind (cpr_tp_id 11) of that name.
-- WebHooks / WebHook: the webhooks, which designers add and change through the program.
INSERT INTO ConfigObjects (ObjectName, Description, IsCollection, ParentName, DefaultChild, TableName, ConnStringId,
                                  KeyFields, SortExpression, Configuration)
  VALUES ('GipeWorkflows', 'Workflows', 1, NULL, 'GipeWorkflow', 'GipeWorkflows', 'ApplicationServices',
          'WorkflowId|Version', 'Version', 1),
         ('GipeWorkflow', 'Workflow', 0, 'GipeWorkflows', NULL, 'GipeWorkflows', 'ApplicationServices',
          'WorkflowId|Version', NULL, 1),
         ('WorkflowProcesses', 'Processes', 1, NULL, 'WorkflowProcess', 'ConfigProcesses', 'ApplicationServices',
          'codigo', 'codigo', 1),
         ('WorkflowProcess', 'Process', 0, 'WorkflowProcesses', NULL, 'ConfigProcesses', 'ApplicationServices',
          'codigo', NULL, 1),
         ('WebHooks', 'Webhooks', 1, NULL, 'WebHook', 'WebHooks', 'ApplicationServices', 'WebHookId', 'WebHookId', 1),
         ('WebHook', 'Webhook', 0, 'WebHooks', NULL, 'WebHooks', 'ApplicationServices', 'WebHookId', NULL, 1)
  ON DUPLICATE KEY UPDATE ObjectName = ObjectName;
