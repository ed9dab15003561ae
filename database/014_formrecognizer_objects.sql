-- 004: the processes of FormRecognizer (Azure Form Recognizer and Blob storage), run by name, here because
-- ConfigProcesses is created by 012's files, which load after 004's. Their settings are the AzureCOG* ones.
INSERT IGNORE INTO ConfigProcesses (codigo, cpr_descrip, cpr_tp_id, cpr_file, cpr_class_name, cpr_method_name)
  VALUES ('FormRecognizerAnalyse', 'Analyse a document (layout, or a custom model)', 1, 'OBRIVIA.Processes.dll',
          'OBRIVIA.FormRecognizer', 'HelpDemo'),
         ('FormRecognizerAnalyseInvoice', 'Analyse an invoice', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.FormRecognizer',
          'ReadDocumentTypeInvoice'),
         ('FormRecognizerTrainModel', 'Train a custom model', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.FormRecognizer',
          'TrainModel'),
         ('FormRecognizerModels', 'List the custom models', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.FormRecognizer',
          'GetListOfModels'),
         ('FormRecognizerStorageFiles', 'List the files of a storage container', 1, 'OBRIVIA.Processes.dll',
          'OBRIVIA.FormRecognizer', 'GetFilesOfAzureStorage'),
         ('FormRecognizerStorageContainers', 'List the storage containers', 1, 'OBRIVIA.Processes.dll',
          'OBRIVIA.FormRecognizer', 'GetContainersOfAzureStorage'),
         ('FormRecognizerStorageFile', 'Read a storage file', 1, 'OBRIVIA.Processes.dll', 'OBRIVIA.FormRecognizer',
          'GetFileOfAzureStorage');
